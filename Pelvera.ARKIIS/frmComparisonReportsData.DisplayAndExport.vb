' Routes comparison-report requests by category and subcategory to routines for web-site or
' virtual-directory settings. Each routine fills a UIManagement.Common with the baseline and
' compare data folders, the selections read from the active MDI child, the server names and the
' timestamp folder in Me.Tag, then looks up a table name, calls a display method and reloads both
' sides. Export and preview build a title and tab label from the active child's gComparisonInfo,
' then either open an export dialog or write a timestamped HTM file and show it. ProcessStart
' walks the compare web sites or virtual directories, running DisplayComparison through Me.Invoke,
' reporting percentage progress and stopping early only when _isCanceled was set by the
' ProcessCancel prompt.
#Region "Import statement"

Imports System.IO
Imports System.IO.File
Imports Pelvera.Office.Application.Registry
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.Office

#End Region

Partial Public Class frmComparisonReportsData
    Inherits System.Windows.Forms.Form

#Region "Display Web Site Reports"

    ''' <summary>
    ''' Only "Web Sites Reports" is handled here; both "Virtual Directories Reports" subcategories
    ''' are passed on to DisplayVirDirectoryReports, and any other category or subcategory pair does
    ''' nothing.
    ''' </summary>
    Private Sub DisplayWebSiteReports(ByVal reportCategory As String, ByVal reportSubCategory As String, ByVal topTabName As String, ByVal bottomTabName As String)
        Dim objCommon As New UIManagement.Common
        Dim _objApppool As New UIManagement.ApplicationPoolCommon
        Dim _objDatabsae As New Common.DataBase
        Dim _tableName As String = String.Empty
        Dim _relationQuery As String = String.Empty
        Dim filedNames As String = String.Empty
        Dim _IIsCriteria As String = String.Empty
        Dim _isGapRefresh As Boolean = False
        Dim _tagClicked As String = String.Empty
        Dim _primaryKey As String = String.Empty
        Dim _reportName As String = String.Empty
        Dim _reportHeaderDetailVirDir As String = String.Empty
        Dim _reportHeaderWebsiteDetailVirDir As String = String.Empty
        Dim _reportHeaderWebsite As String = String.Empty
        Dim _reportTitle As String = String.Empty
        Dim _recordClicked As String = String.Empty
        Dim _objMainForm As Object = Nothing

        'set the report info of what website/virtual directory was clicked for reports


        Try

            ' The baseline and compare data are read from the "Baseline Data" and "Compare Data"
            ' subfolders of applicationPath, so both folders must sit directly under it.
            objCommon._applicationPathforComparisonReports = applicationPath
            objCommon._referenceapplicationPathforComparisonReports = applicationPath + "\Baseline Data"
            objCommon._compareapplicationPathforComparisonReports = applicationPath + "\Compare Data"
            objCommon.IsComparisonReports = True

            'To get the Reference Websites and Compare Websites From MainForm
            _objMainForm = MainForm.ActiveMdiChild
            ' The active MDI child is read late-bound as Object, so it must expose
            ' _objBaselineWebSite and _objCompareWebSite; if it lacks them or is Nothing, the
            ' exception goes to the Catch and is only logged.
            objCommon.BaselineWebSite = _objMainForm._objBaselineWebSite
            objCommon.CompareWebSite = _objMainForm._objCompareWebSite
            _objMainForm = Nothing

            ' The timestamp folder comes from this form's Tag, so Tag must already hold the folder
            ' name before any report is displayed.
            objCommon._isWholeIISServerComparison = _isWholeIISServer
            objCommon._referenceServerName = gComparisonInfo.BaselineServerName
            objCommon._compareServerName = gComparisonInfo.CompareServerName
            objCommon._timeStampFoler = Me.Tag
            If reportCategory = "Web Sites Reports" And reportSubCategory = "Web Site Settings" Then
                ' The first argument "Server" and the True in the second position pick the
                ' web-site settings; the ASP.NET branch below passes True in the third position
                ' instead.
                objCommon.GetSelectedProperties("Server", True, False, False, _reportHeaderWebsite, False, "", False)
                _objDatabsae.GetTableNameforWebSiteSettings(topTabName, _tableName, bottomTabName)
                ' DeleteRecord runs before the display against the same table and database; it
                ' gets trimmed tab names, while the display call gets them as passed.
                DeleteRecord(True, False, True, False, topTabName.Trim, bottomTabName.Trim, _tableName, mVariables._webSiteMDBName)
                objCommon.DisplayWebSitesProperties(Me, _ServerName, topTabName, bottomTabName, mVariables._webSiteMDBName, _tableName, Nothing, "", "", "", "", "", "", "", False, "")
                ReLoadBaselineandCompareWebSiteorVirDir(True, False)
            ElseIf reportCategory = "Web Sites Reports" And reportSubCategory = "ASP.NET Settings" Then
                objCommon.GetSelectedProperties("Server", False, True, False, _reportHeaderWebsite, False, "", False)
                ' Any whitespace variant of "Connection Strings" becomes "Connection Strings "
                ' with one trailing space for the table lookup and display, while DeleteRecord
                ' still gets the trimmed text.
                If Trim(topTabName) = "Connection Strings" Then
                    topTabName = "Connection Strings "
                End If
                _objDatabsae.GetTableNameforDotNetSettings(topTabName, _tableName, bottomTabName)
                DeleteRecord(True, False, False, True, topTabName.Trim, bottomTabName.Trim, _tableName, mVariables._DotNetMDBName)
                objCommon.DisplayDotNetProperties(Me, _ServerName, topTabName, bottomTabName, mVariables._DotNetMDBName, _tableName, Nothing, "", "", "", "", "", "", "", False)
                ' The flag pair (True, False) reloads the web-site side; the virtual-directory
                ' routine passes (False, True).
                ReLoadBaselineandCompareWebSiteorVirDir(True, False)

            ElseIf reportCategory = "Virtual Directories Reports" And reportSubCategory = "Web Site Settings" Then
                ' Both virtual-directory subcategories reach the same method, which chooses its
                ' branch again from reportSubCategory alone.
                DisplayVirDirectoryReports(reportCategory, reportSubCategory, topTabName, bottomTabName)
            ElseIf reportCategory = "Virtual Directories Reports" And reportSubCategory = "ASP.NET Settings" Then
                DisplayVirDirectoryReports(reportCategory, reportSubCategory, topTabName, bottomTabName)
            End If

        Catch ex As Exception
            ' Errors are logged and swallowed, so the caller is never told that a display failed;
            ' the Catch and Finally both clear the helper references.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            objCommon = Nothing
            _objDatabsae = Nothing
            _objApppool = Nothing
        Finally
            objCommon = Nothing
            _objDatabsae = Nothing
            _objApppool = Nothing

        End Try
    End Sub

#End Region

#Region "Display Virtual Directory Reports"

    ''' <summary>
    ''' The setup mirrors DisplayWebSiteReports but reads the virtual-directory selections and
    ''' ignores reportCategory. Unlike the web-site branches, no DeleteRecord call comes before the
    ''' display.
    ''' </summary>
    Private Sub DisplayVirDirectoryReports(ByVal reportCategory As String, ByVal reportSubCategory As String, ByVal topTabName As String, ByVal bottomTabName As String)
        Dim _objDatabsae As New Common.DataBase
        Dim _objCommon As New UIManagement.Common
        Dim _IIsCriteria As String = String.Empty
        Dim _tagClicked As String = String.Empty
        Dim _tableName As String = String.Empty
        Dim _isGapRefresh As Boolean = False
        Dim _reportHeaderVirDirAspnet As String = String.Empty
        Dim _reportHeaderVirDirWebsiteDetail As String = String.Empty
        Dim _reportHeaderWebsiteDetailVirDir As String = String.Empty
        Dim _reportName As String = String.Empty
        Dim _reportTitle As String = String.Empty
        Dim _primaryKey As String = String.Empty
        Dim _recordClicked As String = String.Empty
        Dim _objMainForm As Object = Nothing
        Dim _comparisionProType As String = "tblVirDirStandardPowerReports"
        Dim _virDirMDBName As String = "IISGlobalDatabase.mdb"
        ' This tag is passed as the first argument of GetSelectedProperties where the web-site
        ' routine passes "Server".
        Dim _compareTagName As String = "VirtualDirectory"

        Try

            _objCommon._applicationPathforComparisonReports = applicationPath
            _objCommon._referenceapplicationPathforComparisonReports = applicationPath + "\Baseline Data"
            _objCommon._compareapplicationPathforComparisonReports = applicationPath + "\Compare Data"
            _objCommon.IsComparisonReports = True

            'To get the Reference Websites and Compare Websites From MainForm
            _objMainForm = MainForm.ActiveMdiChild
            ' As with the web sites, the active child must expose _objBaselineVirDir and
            ' _objCompareVirDir, or the Catch logs the failure.
            _objCommon.BaselineVirtualDirectory = _objMainForm._objBaselineVirDir
            _objCommon.CompareVirtualDirectory = _objMainForm._objCompareVirDir
            _objMainForm = Nothing

            _objCommon._timeStampFoler = Me.Tag
            _objCommon._isWholeIISServerComparison = _isWholeIISServer
            _objCommon._referenceServerName = gComparisonInfo.BaselineServerName
            _objCommon._compareServerName = gComparisonInfo.CompareServerName
            If reportSubCategory = "Web Site Settings" Then
                _objCommon.GetSelectedProperties(_compareTagName, True, False, False, _reportHeaderVirDirWebsiteDetail, False, "", False)
                _objDatabsae.GetTableNameforVirWebSiteSettings(topTabName, _tableName, bottomTabName)
                ' _IIsCriteria is passed empty and _isGapRefresh False, and nothing in this method
                ' changes either value.
                _objCommon.DisplayWebSitesVirtualDitectories(Me, _ServerName, topTabName, bottomTabName, _IIsCriteria, _isGapRefresh, Pelvera.ARKIIS.mVariables._webSiteVirDirMDBName, _tableName, Nothing, "", "", "", "", "", "", "", False)
                ReLoadBaselineandCompareWebSiteorVirDir(False, True)

            ElseIf reportSubCategory = "ASP.NET Settings" Then
                _objCommon.GetSelectedProperties(_compareTagName, False, True, False, _reportHeaderVirDirWebsiteDetail, False, "", False)
                ' The same trailing-space padding as in the web-site ASP.NET branch is applied
                ' before the table lookup.
                If Trim(topTabName) = "Connection Strings" Then
                    topTabName = "Connection Strings "
                End If
                _objDatabsae.GetTableNameforVirDotNetSettings(topTabName, _tableName, bottomTabName)
                ' ASP.NET settings for virtual directories use the same _DotNetMDBName database as
                ' the web-site ASP.NET branch; only the table lookup differs.
                _objCommon.DisplayDotNetVirtualDirectories(Me, _ServerName, topTabName, bottomTabName, _IIsCriteria, _isGapRefresh, mVariables._DotNetMDBName, _tableName, Nothing, "", "", "", "", "", "", "", False)
                ReLoadBaselineandCompareWebSiteorVirDir(False, True)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            _objCommon = Nothing
            _objDatabsae = Nothing
        End Try
    End Sub

#End Region

#Region "Comparison Export and Preview"
    ''' <summary>
    ''' With isPreview False this opens the modal export dialog; with True it writes an HTM preview
    ''' and opens it in a viewer form. Either way it acts only when the active MDI child is this
    ''' form.
    ''' </summary>
    Function ExportOption(Optional ByVal isPreview As Boolean = False) As Boolean
        Dim _objDatabase As New Common.DataBase
        Dim _objFrmExportComparison As frmExportForComparison
        Dim _comparionDate As String
        Dim _objFrmPreviewComparison As frmPreviewforComparison
        Dim _primaryKey As String = String.Empty
        Dim _comparisonCategory As String = String.Empty
        Dim _comparisonTitle As String = String.Empty
        Dim _selectedTab As String = String.Empty
        Dim _selectedBaseLineSubTab As String = String.Empty
        Dim _popFormName As String = String.Empty
        Dim _timeStamp As String = String.Empty
        Dim _filePath As String = String.Empty
        Dim _objMainForm As Object = Nothing


        Try

            _primaryKey = toolComboPrimarykey.Text
            ' When no list-box category is selected, the label falls back to "Comparison Reports".
            _comparisonCategory = GetListBoxCategory(True, "")
            If _comparisonCategory = String.Empty Then
                _comparisonCategory = "Comparison Reports"
            End If

            _objMainForm = MainForm.ActiveMdiChild

            ' Exit Try skips straight to Finally, so a missing active child or another active form
            ' makes the call do nothing.
            If (_objMainForm Is Nothing) Then
                _objMainForm = Nothing
                Exit Try
            ElseIf (Not _objMainForm.Name = Me.Name) Then
                _objMainForm = Nothing
                Exit Try
            Else
                _comparisonTitle = _objMainForm.gComparisonInfo.ReportName
                _selectedTab = _objMainForm.gComparisonInfo.ReportCategoryName
                _selectedBaseLineSubTab = _objMainForm.gComparisonInfo.ReportSubCategoryName
            End If

            ' Category and subcategory are joined only when both are non-empty; for example "Web
            ' Sites Reports" and "ASP.NET Settings" give "Web Sites Reports-ASP.NET Settings".
            If (_selectedTab = String.Empty) Or (_selectedBaseLineSubTab = String.Empty) Then
            Else
                _selectedTab = _selectedTab + "-" + _selectedBaseLineSubTab
            End If

            ' Export and preview need a title, a tab and a subtab; if any is empty, nothing is
            ' shown and no message is given.
            If _comparisonTitle = String.Empty Or _selectedTab = String.Empty Or _selectedBaseLineSubTab = String.Empty Then
            Else
                If Not isPreview Then
                    ' The dialog gets this form's comparisonGridviewer directly, so it works from
                    ' the grid as it stands.
                    _objFrmExportComparison = New frmExportForComparison(_comparisonTitle.Trim(), _selectedTab.Trim(), _comparisonCategory.Trim(), _primaryKey.Trim(), Me.comparisonGridviewer)
                    _objFrmExportComparison.ShowDialog()
                ElseIf isPreview Then
                    ' Day, hour, minute and second are not zero-padded, so for example day 5 at
                    ' 9:07:03 gives a day part of "5" and a time part of "9.7.3"; the Replace
                    ' calls below turn any "/" or ":" into a folder-safe character.
                    _timeStamp = Format(Now, "yyyy-MM-d H.m.s")
                    _timeStamp = Microsoft.VisualBasic.Strings.Replace(_timeStamp, "/", "-")
                    _timeStamp = Microsoft.VisualBasic.Strings.Replace(_timeStamp.ToString, ":", ".")
                    ' TrimEnd stops a trailing backslash on the startup path from doubling; each
                    ' preview gets its own timestamp folder, but two previews in the same second
                    ' share the folder and file name.
                    _filePath = Common.Product.GetApplicationStartupPath.TrimEnd("\"c) + "\Comparison\Preview\" + _timeStamp
                    If Not Directory.Exists(_filePath.Trim()) Then Directory.CreateDirectory(_filePath.Trim())
                    _filePath = _filePath + "\Preview_Comparison.htm"
                    ' ShowExportandPreview returns the path it used; an empty result means no
                    ' viewer is opened.
                    _filePath = _objDatabase.ShowExportandPreview(_filePath.Trim(), _comparisonTitle.Trim(), _selectedTab.Trim(), _comparisonCategory.Trim(), _primaryKey.Trim(), Me.comparisonGridviewer, True)
                    If _filePath <> String.Empty Then
                        _objFrmPreviewComparison = New frmPreviewforComparison(_filePath)
                        ' The preview window is modeless, so several previews can stay open at
                        ' once.
                        _objFrmPreviewComparison.Show()
                    End If
                End If

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            _objDatabase = Nothing
            _objFrmExportComparison = Nothing
            _objMainForm = Nothing
            _objFrmPreviewComparison = Nothing
        Finally
            _objDatabase = Nothing
            _objFrmExportComparison = Nothing
            _objMainForm = Nothing
            _objFrmPreviewComparison = Nothing
        End Try
    End Function
#End Region

#Region "Refresh Option"

    Private Sub menuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuRefresh.Click
        Try
            ' The wait cursor is shown only while RefreshOption runs.
            Cursor.Current = Cursors.WaitCursor
            RefreshOption()
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

#End Region

#Region "Print Preview and Export Comparison Report"

    ''' <summary>
    ''' The toolbar button and the menu item below both request a preview by calling
    ''' ExportOption(True).
    ''' </summary>
    Private Sub toolPrintpreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolPrintpreview.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            ExportOption(True)
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub menuPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menuPrintPreview.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            ExportOption(True)
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

#End Region

#Region "Hide Checkbox"

    ''' <summary>
    ''' These click handlers on the toolbar, labels, form and favorites group all route to
    ''' HideCheckbox, so a click almost anywhere on the form hides it.
    ''' </summary>
    Private Sub toolComparisonReports_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles toolComparisonReports.MouseClick
        Try
            HideCheckbox()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub lblBaselineHeader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBaselineHeader.Click
        Try
            HideCheckbox()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub lblBaselineHeaderText_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBaselineHeaderText.MouseClick
        Try
            HideCheckbox()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub lblCompareServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCompareServer.Click
        Try
            HideCheckbox()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub lblCompareservervalue_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblCompareservervalue.MouseClick
        Try
            HideCheckbox()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub frmComparisonReportsData_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        Try
            HideCheckbox()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub grpFavorites_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grpFavorites.MouseClick
        Try
            HideCheckbox()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

#End Region

#Region "Process Status Update"

    ''' <summary>
    ''' The answer is stored in _isCanceled, which the loops in ProcessStart check after asking the
    ''' status updater to cancel.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As System.Object, ByVal e As Pelvera.Office.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        If MsgBox("Do you want to cancel this operation? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            _isCanceled = True
        Else
            _isCanceled = False
        End If
    End Sub

    ''' <summary>
    ''' Each item is shown through Me.Invoke, which runs DisplayComparison on the thread that owns
    ''' the form and waits for it to finish. _website takes priority over _virdir when both are set.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As System.Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim _totalVirDirRecordsCount As Long
        Dim _currentRecordIndex As Long = 1
        processStatusUpdater.CanCancel = True
        Dim _websiteName As String
        Dim _virdirName As String

        'function call for save infromation

        If _website Then
            ' Progress is item index over total; with 4 sites the steps are 25, 50, 75 and 100,
            ' and with 3 they are 33, 67 and 100 after CInt rounding. An empty list skips the
            ' loop, so the division never runs with zero.
            _totalVirDirRecordsCount = _comparewebSite.Count
            For Each _websiteName In Me._comparewebSite
                'set the comparison information 
                'saving information for the selected web site 
                'function call for save infromation
                If Not _isWholeIISServer Then
                    ' For a single-server comparison both paths are the data folder plus the site
                    ' name. For a whole-server one both paths use the compare server's prefix; for
                    ' example compare server "S2" and site "Default" give "S2-Default" under each
                    ' data folder, while the reference name gets the reference server's prefix.
                    Me.Invoke(New DisplayComparisonReports(AddressOf DisplayComparison), New Object() {Me._referenceApplicationPath & "\" & _websiteName, Me._compareApplicationPath & "\" & _websiteName, _selectedCSVFileName, _referenceWebSite, _websiteName, _reportFields, _reportName, _isReportHeader, _reportSubCategory, True, False})
                ElseIf _isWholeIISServer Then
                    Me.Invoke(New DisplayComparisonReports(AddressOf DisplayComparison), New Object() {Me._referenceApplicationPath & "\" & _compareServer & "-" & _websiteName, Me._compareApplicationPath & "\" & _compareServer & "-" & _websiteName, _selectedCSVFileName, _refereceServer & "-" & _websiteName, _compareServer & "-" & _websiteName, _reportFields, _reportName, _isReportHeader, _reportSubCategory, True, False})
                End If
                ' _isReportHeader keeps its incoming value for the first item only; every later
                ' item is displayed with it False.
                _isReportHeader = False
                processStatusUpdater.OnProcessStatusUpdate("Comparing... " & _websiteName, CInt((_currentRecordIndex / _totalVirDirRecordsCount) * 100))
                _currentRecordIndex += 1
                ' After a cancel request the updater is told to cancel, but the loop exits only if
                ' _isCanceled is True; if the user answered No, comparison goes on with the next
                ' item.
                If processStatusUpdater.IsCancelRequested Then
                    processStatusUpdater.OnProcessStatusUpdate("Cancelling...")
                    processStatusUpdater.CancelProcess()
                    If _isCanceled Then Exit For
                End If
            Next
        ElseIf _virdir Then
            _totalVirDirRecordsCount = _compareVirDir.Count
            For Each _virdirName In Me._compareVirDir
                'set the comparison information 
                'saving information for the selected Virtual Directory  
                If Not _isWholeIISServer Then
                    ' The last two arguments (False, True) put DisplayComparison in
                    ' virtual-directory mode; the web-site loop passes (True, False).
                    Me.Invoke(New DisplayComparisonReports(AddressOf DisplayComparison), New Object() {Me._referenceApplicationPath & "\" & _virdirName, Me._compareApplicationPath & "\" & _virdirName, _selectedCSVFileName, _referenceVirDir, _virdirName, _reportFields, _reportName, _isReportHeader, _reportSubCategory, False, True})
                ElseIf _isWholeIISServer Then
                    ' Whole-server virtual-directory paths follow the same server-prefix pattern
                    ' as the web-site loop.
                    Me.Invoke(New DisplayComparisonReports(AddressOf DisplayComparison), New Object() {Me._referenceApplicationPath & "\" & _compareServer & "-" & _virdirName, Me._compareApplicationPath & "\" & _compareServer & "-" & _virdirName, _selectedCSVFileName, _refereceServer & "-" & _virdirName, _compareServer & "-" & _virdirName, _reportFields, _reportName, _isReportHeader, _reportSubCategory, False, True})
                End If
                _isReportHeader = False
                ' The same index-over-count progress applies, here based on _compareVirDir.Count.
                processStatusUpdater.OnProcessStatusUpdate("Comparing... " & _virdirName, CInt((_currentRecordIndex / _totalVirDirRecordsCount) * 100))
                _currentRecordIndex += 1
                If processStatusUpdater.IsCancelRequested Then
                    processStatusUpdater.OnProcessStatusUpdate("Cancelling...")
                    processStatusUpdater.CancelProcess()
                    If _isCanceled Then Exit For
                End If
            Next
        End If

    End Sub

#End Region

End Class
