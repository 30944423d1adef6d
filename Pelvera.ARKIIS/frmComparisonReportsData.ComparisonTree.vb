' Builds and drives the comparison tree of frmComparisonReportsData. GetSelectedReports walks a
' source tree recursively and copies each checked leaf into the comparison tree as a header, a
' settings subheader, an optional top tab and a report leaf. It keeps the last-created nodes in
' shared form fields so later leaves attach to them. Selecting or re-clicking a report leaf in
' tvwComparison classifies it by its tag and passes it to
' ComparingFunctionForAfterSelectandNodeClick, which reads the report's settings and category from
' the database, resets the web site lists and starts the baseline-versus-compare load. The
' remaining helpers remove grid rows for a collapsed report and clear form-level tables and state.
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.UIManagement
Imports Pelvera.ARKIIS.Common
Imports UI_Management.UIManagement.UIManagement
Imports System.Windows.Forms

Partial Public Class frmComparisonReportsData
    Inherits System.Windows.Forms.Form

#Region "TreeView Global Variables"

#End Region

#Region "Recursive Funct"
    ''' <summary>
    ''' Depth-first walk of tvwCommonNode's children that mirrors every checked leaf into
    ''' comparisonTreeview; the header, subheader and tab nodes live in form fields, so calls across
    ''' the recursion share and reuse them instead of adding duplicates.
    ''' </summary>
    Private Function GetSelectedReports(ByVal tvwCommonNode As TreeNode, ByVal comparisonTreeview As TreeView) As Boolean
        Dim _currentDatabase As DataBase = New DataBase
        Dim separator() As String
        Dim firstPart As String
        Dim lastPart As String
        Dim tagName As String
        Dim mainNodeName As String
        Dim subheaderNodeName As String
        Dim imageColumn As DataGridViewImageColumn
        Dim i As Integer
        Dim categoryName As String
        Dim reportCategoryName As String
        Dim reportSubCategoryName As String
        Dim perfReportID As String
        Dim selectedWebSiteorVirDirName As String

        mainNodeName = String.Empty
        tagName = String.Empty
        categoryName = String.Empty
        perfReportID = String.Empty
        reportCategoryName = String.Empty
        reportSubCategoryName = String.Empty
        selectedWebSiteorVirDirName = String.Empty

        imageColumn = New DataGridViewImageColumn
        i = 0
        subheaderNodeName = String.Empty
        Try
            ' Every child is visited and recursed into whatever its image, so checked leaves at
            ' any depth are found.
            For Each oSubNode As TreeNode In tvwCommonNode.Nodes
                If oSubNode.ImageKey = "Check" Or oSubNode.ImageKey = "Uncheck" Then
                    ' Only leaves drawn with the "Check" image become reports; checked nodes that
                    ' have children only group their leaves.
                    If oSubNode.ImageKey = "Check" And oSubNode.Nodes.Count = 0 Then
                        categoryName = ""
                        categoryName = oSubNode.FullPath
                        ' A leaf under a checkable group that is not a settings subheader is a
                        ' bottom tab: its parent's text is the top tab and its own text is the tab
                        ' name, giving four levels such as header, "Web Site Settings", top tab,
                        ' leaf.
                        If (oSubNode.Parent.ImageKey = "Check" Or oSubNode.Parent.ImageKey = "Uncheck") And (oSubNode.Parent.Text <> "Web Site Settings" And oSubNode.Parent.Text <> "ASP.NET Settings") Then
                            mainNodeName = oSubNode.Parent.Text
                            tagName = oSubNode.Text
                            perfReportID = CStr(oSubNode.Tag)
                        Else
                            ' Otherwise the leaf sits directly under the subheader, so the shared
                            ' top tab is reset and any later tabbed leaf starts a fresh top tab.
                            mainNodeName = oSubNode.Text
                            tagName = String.Empty
                            _topTabNode = Nothing
                            perfReportID = CStr(oSubNode.Tag)
                            _isTopTabAdded = False
                        End If
                        ' FullPath joins node texts with the tree's path separator, which defaults
                        ' to a backslash; a path with at least one backslash yields two or more
                        ' parts, so both indexes below exist.
                        If categoryName.Contains("\") Then
                            separator = Split(categoryName, "\")
                            If IsArray(separator) Then
                                ' For "Web Sites Reports\Web Site Settings\Authentication",
                                ' lastPart is "Web Sites Reports" (the root) and firstPart is "Web
                                ' Site Settings" (the second level).
                                lastPart = separator(0)
                                firstPart = separator(1)
                                If lastPart = "Web Sites Reports" Or lastPart = "Virtual Directories Reports" Then
                                    If lastPart = "Web Sites Reports" Then
                                        ' The header is added only when the node held in
                                        ' _reportHeaderNode is not already in the comparison tree,
                                        ' so consecutive leaves share one header node.
                                        If Not comparisonTreeview.Nodes.Contains(_reportHeaderNode) Then
                                            _reportHeaderNode = comparisonTreeview.Nodes.Add(lastPart, lastPart, "website report", "website report")
                                            _reportHeaderNode.Tag = ReportCategoryView
                                        End If
                                    ElseIf lastPart = "Virtual Directories Reports" Then
                                        If Not comparisonTreeview.Nodes.Contains(_reportHeaderNode) Then
                                            _reportHeaderNode = comparisonTreeview.Nodes.Add(lastPart, lastPart, "VirtualDirectory", "VirtualDirectory")
                                            _reportHeaderNode.Tag = ReportCategoryView
                                        End If
                                    End If
                                    ' Each settings subheader is created once per header in the
                                    ' same way and tagged ReportSubCategoryView, which the
                                    ' selection handlers skip.
                                    If (firstPart = "Web Site Settings") Then
                                        If Not (_reportHeaderNode.Nodes.Contains(_reportWebSiteSubHeaderNode)) Then
                                            _reportWebSiteSubHeaderNode = _reportHeaderNode.Nodes.Add(firstPart, firstPart, "report", "report")
                                            _reportWebSiteSubHeaderNode.Tag = ReportSubCategoryView
                                        End If
                                        ' An untabbed leaf goes straight under the subheader,
                                        ' tagged with its report ID so selecting it can load the
                                        ' report.
                                        If (tagName = String.Empty) Then
                                            _bottomTabNode = _reportWebSiteSubHeaderNode.Nodes.Add(mainNodeName, mainNodeName, "report", "report")
                                            _bottomTabNode.Tag = perfReportID
                                        Else
                                            ' The current top tab is reused while it belongs to
                                            ' this subheader and its trimmed text matches
                                            ' mainNodeName; any other name adds a new top tab
                                            ' node.
                                            If Not (_reportWebSiteSubHeaderNode.Nodes.Contains(_topTabNode)) Then
                                                _topTabNode = _reportWebSiteSubHeaderNode.Nodes.Add(mainNodeName, mainNodeName, "report", "report")
                                                _topTabNode.Tag = ReportTopTab

                                            Else
                                                If _topTabNode.Text.Trim <> mainNodeName.Trim Then
                                                    _topTabNode = _reportWebSiteSubHeaderNode.Nodes.Add(mainNodeName, mainNodeName, "report", "report")
                                                End If

                                            End If
                                            ' The leaf itself carries the report ID, while its top
                                            ' tab parent is tagged ReportTopTab and so is never
                                            ' treated as a report.
                                            _bottomTabNode = _topTabNode.Nodes.Add(tagName, tagName, "report", "report")
                                            _bottomTabNode.Tag = perfReportID
                                        End If
                                    ElseIf (firstPart = "ASP.NET Settings") Then
                                        If Not (_reportHeaderNode.Nodes.Contains(_reportASPSubHeaderNode)) Then
                                            _reportASPSubHeaderNode = _reportHeaderNode.Nodes.Add(firstPart, firstPart, "report", "report")
                                            _reportASPSubHeaderNode.Tag = ReportSubCategoryView
                                        End If
                                        If (tagName = String.Empty) Then
                                            _bottomTabNode = _reportASPSubHeaderNode.Nodes.Add(mainNodeName, mainNodeName, "report", "report")
                                            _bottomTabNode.Tag = perfReportID
                                        Else
                                            If Not (_reportASPSubHeaderNode.Nodes.Contains(_topTabNode)) Then
                                                _topTabNode = _reportASPSubHeaderNode.Nodes.Add(mainNodeName, mainNodeName, "report", "report")
                                                _topTabNode.Tag = ReportTopTab
                                            Else
                                                If _topTabNode.Text.Trim <> mainNodeName.Trim Then
                                                    _topTabNode = _reportASPSubHeaderNode.Nodes.Add(mainNodeName, mainNodeName, "report", "report")
                                                End If
                                            End If
                                            _bottomTabNode = _topTabNode.Nodes.Add(tagName, tagName, "report", "report")
                                            _bottomTabNode.Tag = perfReportID
                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' Recursion sits inside the Try, so an error in one subtree is logged at that
                ' level and the loop of the caller carries on with its next sibling.
                GetSelectedReports(oSubNode, comparisonTreeview)
            Next
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            _currentDatabase = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Finds the first grid row whose tag matches reportTagValue and hands its index to the
    ''' recursive remover; rows of one report sit together, so only the first match matters.
    ''' </summary>
    Private Sub RemoveRowsforCollapse(ByVal reportTagValue As String)
        Dim index As Long

        Try

            For Each oRow As DataGridViewRow In Me.comparisonGridviewer.Rows
                If oRow.Tag = reportTagValue Then
                    index = oRow.Index
                    RemoveRowsforCollapseusingRecursive(reportTagValue, index)
                    Exit For
                End If
            Next

        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the run of consecutive rows tagged reportTagValue, starting at rowIndex, one row per
    ''' call.
    ''' </summary>
    Private Function RemoveRowsforCollapseusingRecursive(ByVal reportTagValue As String, ByVal rowIndex As Long) As Boolean
        Try
            If Me.comparisonGridviewer.Rows(rowIndex).Tag = reportTagValue Then
                Me.comparisonGridviewer.Rows.RemoveAt(rowIndex)
                ' After RemoveAt the following row moves into rowIndex, so the same index is
                ' checked again; the recursion stops at the first row with a different tag.
                RemoveRowsforCollapseusingRecursive(reportTagValue, rowIndex)
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

#End Region

#Region "Common functions - End"
    ''' <summary>
    ''' Clean up globale Varibales
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CleanupWebSites()
        ' Empties the reference names and compare collections so
        ' EnumerateBaselineAndCompareWebSiteorVir refills them from scratch for the next report.
        Try
            _referenceWebSite = String.Empty
            _referenceVirDir = String.Empty
            _comparewebSite.Clear()
            _compareVirDir.Clear()
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
#End Region
#Region "get  web site or number of virtual directories"
    ''' <summary>
    ''' Reads the top tab, bottom tab and field list of one standard report into the ByRef arguments
    ''' and returns the database helper's result; an exception is logged and gives an empty string,
    ''' which callers treat as nothing to compare.
    ''' </summary>
    Private Function GetSelectedWebSiteorVirDirbyTreeview(ByVal selectedReportID As String, ByRef reportFields As String, ByRef topTabName As String, ByRef bottomTabName As String) As String
        Dim currentDatabase As DataBase = New DataBase
        Dim connectionStr As String
        Dim retVal As String

        Try
            retVal = String.Empty
            ' Both the report ID and _standardReportType pass through Quotes before being joined
            ' into the SQL text.
            connectionStr = "Select [Report Top Tab], [Report Bottom Tab] ,[Report Fields] from tblPowerReportSettings where [Report ID] = " + currentDatabase.Quotes(selectedReportID) + " AND [Report Type] = " + currentDatabase.Quotes(_standardReportType)
            retVal = currentDatabase.GetTopTabBottomTabNameforStandardReports(connectionStr, _globalDatabase, topTabName, bottomTabName, reportFields)
            Return retVal
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            retVal = String.Empty
            Return retVal
        Finally
            currentDatabase = Nothing
        End Try
    End Function
#End Region

#Region "Comparison treeview Functions"

    ''' <summary>
    ''' Loads the comparison for a report leaf once the user selects it in tvwComparison.
    ''' </summary>
    Private Sub tvwComparison_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwComparison.AfterSelect

        Try
            HideCheckbox()
            ' Selections set by code arrive with TreeViewAction.Unknown and are ignored, so only
            ' user-driven selections start a load.
            If e.Action = TreeViewAction.[Unknown] Then
                Return
            End If
            _isVirDirReportSelected = False

            If e.Node Is Nothing Then
                Return
            End If
            ' Header, subheader and top tab tags, and an empty tag, mark grouping nodes; only
            ' leaves holding a report ID go on.
            If e.Node.Tag <> ReportCategoryView And e.Node.Tag <> ReportSubCategoryView And e.Node.Tag <> ReportTopTab And e.Node.Tag <> Nothing Then
                Dim number As Integer = 1
                ' Compares the tag with "1" through "43": a match leaves the flag False, anything
                ' else leaves it True, e.g. tag "7" gives False and tag "51" gives True.
                Do
                    If e.Node.Tag = number.ToString Then
                        _isVirDirReportSelected = False
                        Exit Do
                    Else
                        _isVirDirReportSelected = True
                    End If
                    number = number + 1
                Loop Until number > 43

                ' Leaves directly under a settings subheader show just their own text in the
                ' label; tabbed leaves show "top tab-leaf", e.g. "Authentication-Windows", but
                ' only while the label still reads "Web Sites Reports".
                If e.Node.Parent.Text = "Web Site Settings" Or e.Node.Parent.Text = "ASP.NET Settings" Then
                    If Me.lblReportName.Text = "Web Sites Reports" Then

                        Me.lblReportName.Text = e.Node.Text
                    End If

                ElseIf Me.lblReportName.Text = "Web Sites Reports" Then

                    Me.lblReportName.Text = e.Node.Parent.Text + "-" + e.Node.Text
                End If
                ComparingFunctionForAfterSelectandNodeClick(e.Node, _isVirDirReportSelected)
            End If


        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Any click on the tree hides the checkbox before other handlers run.
    ''' </summary>
    Private Sub tvwComparison_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwComparison.MouseClick
        Try
            HideCheckbox()
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)

        End Try
    End Sub

    Private Sub tvwComparison_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwComparison.MouseUp
        Try


            ' A right-click opens ctMenu at the mouse position, but only when this form is
            ' MainForm's active MDI child; Activate brings it to the front first.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                If MainForm.ActiveMdiChild.Name <> Me.Name Then
                    Exit Sub
                End If

                Activate()
                Dim mousePos As New Point(e.X, e.Y)
                ctMenu.Show(Me.tvwComparison, mousePos)
                mousePos = Nothing
            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Lets a click on the already selected report leaf rerun the comparison, since AfterSelect is
    ''' not raised when the selection does not change.
    ''' </summary>
    Private Sub tvwComparison_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwComparison.NodeMouseClick
        Try
            ' Right-clicks are left to the MouseUp handler, which shows the context menu.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Exit Sub
            End If
            HideCheckbox()
            _isVirDirReportSelected = False

            Dim selectedNode As TreeNode
            selectedNode = tvwComparison.SelectedNode
            If selectedNode Is Nothing Then
                Return
            End If
            ' Proceeds only for a leaf whose tag equals the selected node's tag, then applies the
            ' same tag filter and 1-to-43 classification as AfterSelect.
            If e.Node.Nodes.Count = 0 AndAlso selectedNode.Tag = e.Node.Tag Then
                If selectedNode.Tag <> ReportCategoryView And selectedNode.Tag <> ReportSubCategoryView And selectedNode.Tag <> ReportTopTab And selectedNode.Tag <> Nothing Then
                    Dim number As Integer = 1
                    Do
                        If e.Node.Tag = number.ToString Then
                            _isVirDirReportSelected = False
                            Exit Do
                        Else
                            _isVirDirReportSelected = True
                        End If
                        number = number + 1
                    Loop Until number > 43
                    ComparingFunctionForAfterSelectandNodeClick(selectedNode, _isVirDirReportSelected)
                End If


            End If
        Catch ex As Exception

            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Shared loader for both tree handlers: fetches the report's settings and category names, then
    ''' rebuilds the baseline and compare lists and shows the report for the chosen web sites or
    ''' virtual directories.
    ''' </summary>
    Private Sub ComparingFunctionForAfterSelectandNodeClick(ByVal node As TreeNode, Optional ByVal isVirtualDirectories As Boolean = False, Optional ByVal isRefreshData As Boolean = False)
        Dim currentDatabase As DataBase = New DataBase
        Dim bottomTabName As String
        Dim topTabName As String = String.Empty
        Dim reportFields As String
        Dim selectedWebSiteorVirDirName As String
        Dim categoryName As String
        Dim reportCategoryName As String
        Dim reportSubCategoryName As String
        Dim perfReportID As String
        bottomTabName = String.Empty
        reportFields = String.Empty
        categoryName = String.Empty
        reportCategoryName = String.Empty
        reportSubCategoryName = String.Empty

        Try
            ' Guards against grouping nodes again, because the method can also be called with
            ' isRefreshData from other code.
            If node.Tag <> ReportCategoryView And node.Tag <> ReportSubCategoryView And node.Tag <> ReportTopTab And node.Tag <> Nothing Then
                perfReportID = node.Tag
                selectedWebSiteorVirDirName = GetSelectedWebSiteorVirDirbyTreeview(perfReportID, reportFields, topTabName, bottomTabName)
                ' The subcategory and category come from tblPowerReports with the same report ID
                ' and type filter as the settings query.
                reportSubCategoryName = currentDatabase.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression("Select [Report Subcategory] from tblPowerReports where [Report ID] = " + currentDatabase.Quotes(perfReportID) + " AND [Report Type] = " + currentDatabase.Quotes(_standardReportType), _globalDatabase)
                reportCategoryName = currentDatabase.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression("Select [Report Category] from tblPowerReports where [Report ID] = " + currentDatabase.Quotes(perfReportID) + " AND [Report Type] = " + currentDatabase.Quotes(_standardReportType), _globalDatabase)
                ' A report with no bottom tab is named by its top tab.
                If bottomTabName.Trim = String.Empty Then
                    categoryName = topTabName.Trim
                Else
                    categoryName = bottomTabName.Trim
                End If

                ' An empty settings result stops the load here, leaving the grid and lists as they
                ' were.
                If selectedWebSiteorVirDirName <> String.Empty Then
                    ' On refresh the common data is collected again before the lists are rebuilt.
                    If isRefreshData Then
                        CollectDataFromCommon(reportCategoryName, node.FullPath)
                    End If

                    ' Order matters: clearing must come before enumeration, and the row pointer
                    ' returns to 0 before the folders are loaded for the new report.
                    CleanupWebSites()
                    EnumerateBaselineAndCompareWebSiteorVir()
                    _selectedRow = 0
                    GetBaselineFolderAndCompareFolder(selectedWebSiteorVirDirName, reportFields, topTabName, bottomTabName, reportCategoryName, reportSubCategoryName, isVirtualDirectories)
                End If

            End If
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            currentDatabase = Nothing
        End Try
    End Sub
#End Region

#Region "Clean up ARK Analyser"
    ''' <summary>
    ''' Asks an ARKAnalyzer bound to MainForm to remove its table under the application startup
    ''' path; failures are only logged.
    ''' </summary>
    Private Sub RemoveARKAnalyserTable()
        Dim analyzer As New UI_Management.ARKAnalyzer(MainForm, Nothing)
        Try
            analyzer.Removetable(Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath)
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            analyzer = Nothing
        End Try
    End Sub
#End Region

#Region "Cleanup Dataset"
    ''' <summary>
    ''' Rows.Clear empties the four change tables but keeps their columns, so they can be refilled
    ''' without being rebuilt.
    ''' </summary>
    Private Sub CleanedupDatasets()
        Try
            _modifiedVerticalTable.Rows.Clear()
            _modifiedTable.Rows.Clear()
            _addedTable.Rows.Clear()
            _deletedTable.Rows.Clear()
        Catch ex As Exception
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

#End Region

End Class
