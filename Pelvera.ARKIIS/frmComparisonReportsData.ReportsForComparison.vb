' Sets up the comparison-report window for one of five comparison modes read from gComparisonInfo.
' The constructor keeps the web-site and virtual-directory report trees. ShowReportsforComparison
' adds the four grid columns, sets the title, toggles controls through
' ControlsVisibleHierarchical, moves them into place, and then copies selected report nodes into
' tvwComparison with GetSelectedReports. ReportSelectionbyDefault walks that tree depth-first to
' select and open the first real report, stopping through the shared _isExit flag. Every method
' except the constructor logs exceptions to the error log instead of rethrowing them.
Option Explicit On 
Option Strict Off

Imports System.ComponentModel
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging.ErrorLog
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Reflection

Partial Public Class frmComparisonReportsData

    Inherits Form

    Private _isShowWebSiteSetting As Boolean = False
    Private _isShowASPSetting As Boolean = False
    Private _isTopTabAdded As Boolean = False

    Public _comparewebSite As New ArrayList                      'these arraylist contains selected websites and virtual directories to  ' compare with primary key
    Public _compareVirDir As New ArrayList
    Public _propertiesHeader As String = String.Empty            'these variables used to fill properties column in comparison grid
    Public _referenceValue As String = String.Empty
    Public _compareValue As String = String.Empty
    Public _emptyRow As Boolean = False                         ' if one comparison completed this becomes true 

    Private _isCellPaint As Boolean = False                     'this variable used when replace the text in the same cell
    Private _isShowcase As Boolean = False                      ' used mark whether show case or not
    Private _isShowReports As Boolean = False                   ' used to mark whether show report or not
    Private _isVirDirReportSelected As Boolean = False          'used to check virtual directory reports selected
    Private _isExit As Boolean = False                          'used to exit sub report When selected report added
    Private _isCanceled As Boolean = False                      'if comparison report selected is already compared and if user choosr cancel button in msgbox it  becomes true
    Private _website As Boolean = False
    Private _virdir As Boolean = False
    Private _isWholeIISServer As Boolean = False        ' used to finf out this compairison is whole iis server comparison
    Private _isReportHeader As Boolean = False                  'here i take threse variables to write data in return data base when showing suggestion values

    Private _modifiedTable As New DataTable
    Private _modifiedVerticalTable As New DataTable
    Private _addedTable As New DataTable                        ' these tables used to store or to export comparison data ie added and deleted colummns
    Private _deletedTable As New DataTable
    Private _isDeleteColumns As Boolean = False                 'used to chech if any column deleted to code temporary when column width changed or deleted
    Private _isCompared As Boolean = False                      ' used to track the comparison completed and used to code temporary when column width changed or deleted
    Private _isFormLoad As Boolean = False                      ' used to track form loaded in code of color and rectangle to paint
    ''' <summary>
    ''' Read once, when the form's fields are initialized, and used only to build applicationPath
    ''' below.
    ''' </summary>
    Private environmentUserName As String = Environment.UserName       'used store the loginuser name
    ''' <summary>
    ''' VB initializes fields in declaration order, so environmentUserName must stay above this
    ''' line, or .Trim would run on Nothing and throw. Example: a startup path of "C:\App\" and user
    ''' "jdoe" give "C:\App\Comparison\jdoe", because trailing backslashes are trimmed before
    ''' "\Comparison\" is appended.
    ''' </summary>
    Public applicationPath As String = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\Comparison\" & environmentUserName.Trim

    Public _ServerName As String = String.Empty                          ' for server comparison it holds server name or web site name

    ''' <summary>
    ''' Sizes the grid columns. With one column, that column fills the grid. Otherwise the last
    ''' column fills with a 250-pixel floor, the first column stops auto-sizing, and every column is
    ''' then set to 250 pixels wide. With no columns at all, the index Count - 1 is -1 and throws,
    ''' and the Catch logs it.
    ''' </summary>
    Private Function ResizeColumntoSetforMinimumWidth() As Boolean

        Dim dataGridViewColumn As DataGridViewColumn
        Try
            ' A lone column is both first and last, so it only gets Fill, with no minimum width
            ' and no fixed width.
            If comparisonGridviewer.Columns.Count = 1 Then
                dataGridViewColumn = comparisonGridviewer.Columns(comparisonGridviewer.Columns.Count - 1)
                dataGridViewColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Else
                dataGridViewColumn = comparisonGridviewer.Columns(comparisonGridviewer.Columns.Count - 1)
                dataGridViewColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                ' The floor stops the fill column from shrinking below 250 pixels when the form
                ' narrows.
                dataGridViewColumn.MinimumWidth = 250
                dataGridViewColumn = comparisonGridviewer.Columns(0)
                dataGridViewColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                ' The loop also sets column 0 to 250 pixels, which now keeps that width because
                ' its AutoSizeMode was just set to None.
                For comparisonColumnCount As Short = 0 To comparisonGridviewer.Columns.Count - 1
                    comparisonGridviewer.Columns(comparisonColumnCount).Width = 250
                Next
            End If
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", MethodBase.GetCurrentMethod().Name, ex.Message)
            dataGridViewColumn = Nothing
        Finally
            dataGridViewColumn = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Searches the subtree under tvwCommonNode depth-first for the first leaf whose ImageKey is
    ''' "report". It selects that node and, when its Tag is not one of the category, subcategory or
    ''' top-tab markers, runs tvwComparison_AfterSelect for it. _isExit is a form field that this
    ''' method sets but never clears, so a caller must reset it to False first, or the search stops
    ''' after checking the first child node.
    ''' </summary>
    Private Function ReportSelectionbyDefault(ByVal tvwCommonNode As TreeNode) As Boolean

        Try
            For Each reportNode As TreeNode In tvwCommonNode.Nodes
                ' Marker leaves that fail the Tag test below are still selected, so if no real
                ' report is found, SelectedNode is left on the last marker leaf visited.
                If reportNode.ImageKey = "report" And reportNode.Nodes.Count = 0 Then
                    tvwComparison.SelectedNode = reportNode
                    If reportNode.Tag <> ReportCategoryView And reportNode.Tag <> ReportSubCategoryView And reportNode.Tag <> ReportTopTab Then
                        ' The handler is called directly with a synthetic ByMouse event and a
                        ' Nothing sender, so it runs as if the user had clicked the node.
                        Dim e As New TreeViewEventArgs(reportNode, TreeViewAction.ByMouse)
                        tvwComparison_AfterSelect(Nothing, e)
                        e = Nothing
                        _isExit = True
                        Exit For
                    End If
                End If
                ' Checked both before and after the recursive call, so a match found deeper in the
                ' tree unwinds every level of the recursion without visiting more siblings.
                If _isExit Then Exit For
                ReportSelectionbyDefault(reportNode)
                If _isExit Then Exit For
            Next
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The two trees are stored before InitializeComponent. ShowReportsforComparison later reads
    ''' their root nodes: the first tree for every mode, and the second tree only for the combined
    ''' server-to-server mode.
    ''' </summary>
    Public Sub New(ByVal reportsTreeview As TreeView, ByVal virtualDirTreeview As TreeView)

        _reportsTreeview = reportsTreeview
        _virtualDirreportsTreeview = virtualDirTreeview

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Returns text for the current comparison mode, but only when MainForm's active MDI child is a
    ''' form with this form's Name; otherwise it returns an empty string. With isGettingforExport
    ''' set, it returns the same titles that ShowReportsforComparison puts in Me.Text. Without it,
    ''' it returns the web-site or virtual-directory prompt constant. The mode flags are read
    ''' late-bound from that child form.
    ''' </summary>
    Private Function GetListBoxCategory(Optional ByVal isGettingforExport As Boolean = False, Optional ByRef reportName As String = "") As String
        Dim activeChild As Object

        Try
            activeChild = MainForm.ActiveMdiChild
            ' The result is set to empty before the checks, so each early Exit Function returns an
            ' empty string.
            GetListBoxCategory = String.Empty

            If activeChild Is Nothing Then
                activeChild = Nothing
                Exit Function
            End If

            ' Matching is by Name only, so any active child form that carries the same Name passes
            ' this check, and its gComparisonInfo is the one read.
            If Not activeChild.Name = Me.Name Then
                activeChild = Nothing
                Exit Function
            End If

            If isGettingforExport Then
                ' The flags are tested in a fixed order and the first True one wins. If none is
                ' set, the result stays empty.
                If activeChild.gComparisonInfo.IsBaselineWebSiteSelected = True Then
                    GetListBoxCategory = "Comparison Reports-Baseline Web Site"
                ElseIf activeChild.gComparisonInfo.IsBaselineVirtualDirSelected = True Then
                    GetListBoxCategory = "Comparison Reports-Baseline Virtual Directory"
                ElseIf activeChild.gComparisonInfo.IsWholeIISServerWebSiteandVirtualDirSelected = True Then
                    GetListBoxCategory = "Comparison Reports-Server to Server (web sites and virtual directories)"
                ElseIf activeChild.gComparisonInfo.IsWholeIISServerWebSiteSelected = True Then
                    GetListBoxCategory = "Comparison Reports-Server to Server (web sites)"
                ElseIf activeChild.gComparisonInfo.IsWholeIISServerVirtualDirSelected = True Then
                    GetListBoxCategory = "Comparison Reports-Server to Server (virtual directories)"
                End If
            Else
                isGettingforExport = False
                If activeChild.gComparisonInfo.IsBaselineWebSiteSelected = True Then
                    GetListBoxCategory = SELECTWEBSITES
                ElseIf activeChild.gComparisonInfo.IsBaselineVirtualDirSelected = True Then
                    GetListBoxCategory = SELECTVIRDIR
                ElseIf activeChild.gComparisonInfo.IsWholeIISServerWebSiteandVirtualDirSelected = True Then
                    ' The combined web-site and virtual-directory mode uses the web-site prompt,
                    ' matching the web-site column headers it gets in ShowReportsforComparison.
                    GetListBoxCategory = SELECTWEBSITES
                ElseIf activeChild.gComparisonInfo.IsWholeIISServerWebSiteSelected = True Then
                    GetListBoxCategory = SELECTWEBSITES
                ElseIf activeChild.gComparisonInfo.IsWholeIISServerVirtualDirSelected = True Then
                    GetListBoxCategory = SELECTVIRDIR
                End If
            End If
            activeChild = Nothing
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", MethodBase.GetCurrentMethod().Name, ex.Message)
            ' Any failure, including a late-bound call on a child that lacks gComparisonInfo, ends
            ' with an empty result.
            GetListBoxCategory = String.Empty
            activeChild = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Relabels the headers of grid columns 0 to 3 for the web-site or virtual-directory layout.
    ''' The grid must already have at least four columns; with fewer, the index throws and is
    ''' logged. Only HeaderText changes, and each column's Name stays as it was when created, so the
    ''' lookup of the "Properties" column by name works in both layouts.
    ''' </summary>
    Private Function ChangeDataHeader(ByVal isVirtualDirectories As Boolean) As Boolean

        Try

            If Not isVirtualDirectories Then
                comparisonGridviewer.Columns.Item(0).HeaderText = "Web Site(s)"
                comparisonGridviewer.Columns.Item(1).HeaderText = "Properties"
                comparisonGridviewer.Columns.Item(2).HeaderText = "Baseline Web Site Values"
                comparisonGridviewer.Columns.Item(3).HeaderText = "Compared Web Site(s) Values"

                comparisonGridviewer.Columns.Item("Properties").DefaultCellStyle.BackColor = Color.Beige
            ElseIf isVirtualDirectories Then
                comparisonGridviewer.Columns.Item(0).HeaderText = "Virtual Directorie(s)"
                comparisonGridviewer.Columns.Item(1).HeaderText = "Properties"
                comparisonGridviewer.Columns.Item(2).HeaderText = "Baseline Virtual Directory Values"
                comparisonGridviewer.Columns.Item(3).HeaderText = "Compared Virtual Directorie(s) Values"

                comparisonGridviewer.Columns.Item("Properties").DefaultCellStyle.BackColor = Color.Beige
            End If

        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the grid and the report tree for the active comparison mode. The gComparisonInfo
    ''' flags are tested in order and the first True one decides the columns, title and layout. If
    ''' no flag is set, no columns are added, but the report trees are still copied into
    ''' tvwComparison.
    ''' </summary>
    Private Sub ShowReportsforComparison()
        Dim reportNodeCount As Integer
        Dim _dataBase As New DataBase

        Try

            Dim numVisibleCaption As String = lblBaselineText.Text
            ' The root count is taken here, before tvwComparison is filled, and used as the bound
            ' of the copy loop below.
            reportNodeCount = _reportsTreeview.Nodes.Count

            If gComparisonInfo.IsBaselineWebSiteSelected Then

                ' Each column's Name is the same as its header text, so later lookups such as
                ' Item("Properties") find the column by that text.
                comparisonGridviewer.Columns.Add("Web Site(s)", "Web Site(s)")
                comparisonGridviewer.Columns.Add("Properties", "Properties")
                comparisonGridviewer.Columns.Add("Baseline Web Site Values", "Baseline Web Site Values")
                comparisonGridviewer.Columns.Add("Compared Web Site(s) Values", "Compared Web Site(s) Values")

                comparisonGridviewer.Columns.Item("Properties").DefaultCellStyle.BackColor = Color.Beige

                Me.Text = "Comparison Reports-Baseline Web Site"
                ' Baseline mode shows a single selection list and hides the compare-server labels.
                ControlsVisibleHierarchical(False)
                ' A text box that already shows the "no web site" value keeps it. Otherwise it is
                ' cleared, and the prompt is inserted at the caret through SelectedText.
                If Not txtCompareWebSites.Text = NOWEBSITE Then
                    txtCompareWebSites.Clear()
                    txtCompareWebSites.SelectedText = SELECTWEBSITES
                End If

                ' This is the single-row baseline layout. The virtual-directory modes reuse the
                ' same heights but shift the text box, image button, list and Go button 33 pixels
                ' to the right (122 to 155, 332 to 365, 124 to 157, 355 to 388).
                Panel1.Height = 122
                grpFavorites.Height = 119

                toolTextPrimaryKey.Location = New Point(13, 95)
                toolComboPrimarykey.Location = New Point(77, 92)

                txtCompareWebSites.Location = New Point(122, 67)
                cmdImageButton.Location = New Point(332, 67)
                chkListboxforwebsite.Location = New Point(124, 82)
                cmdGo.Location = New Point(355, 66)

            ElseIf gComparisonInfo.IsBaselineVirtualDirSelected Then

                comparisonGridviewer.Columns.Add("Virtual Directorie(s)", "Virtual Directorie(s)")
                comparisonGridviewer.Columns.Add("Properties", "Properties")
                comparisonGridviewer.Columns.Add("Baseline Virtual Directory Values", "Baseline Virtual Directory Values")
                comparisonGridviewer.Columns.Add("Compared Virtual Directorie(s) Values", "Compared Virtual Directorie(s) Values")

                comparisonGridviewer.Columns.Item("Properties").DefaultCellStyle.BackColor = Color.Beige

                Me.Text = "Comparison Reports-Baseline Virtual Directory"
                ControlsVisibleHierarchical(False)
                If Not txtCompareWebSites.Text = NOVIRDIR Then
                    txtCompareWebSites.Clear()
                    txtCompareWebSites.SelectedText = SELECTVIRDIR
                End If

                Panel1.Height = 122
                grpFavorites.Height = 119

                toolTextPrimaryKey.Location = New Point(13, 95)
                toolComboPrimarykey.Location = New Point(77, 92)

                txtCompareWebSites.Location = New Point(155, 67)
                cmdImageButton.Location = New Point(365, 67)
                chkListboxforwebsite.Location = New Point(157, 82)
                cmdGo.Location = New Point(388, 66)

            ElseIf gComparisonInfo.IsWholeIISServerWebSiteandVirtualDirSelected Then

                comparisonGridviewer.Columns.Add("Web Site(s)", "Web Site(s)")
                comparisonGridviewer.Columns.Add("Properties", "Properties")
                comparisonGridviewer.Columns.Add("Baseline Web Site Values", "Baseline Web Site Values")
                comparisonGridviewer.Columns.Add("Compared Web Site(s) Values", "Compared Web Site(s) Values")

                comparisonGridviewer.Columns.Item("Properties").DefaultCellStyle.BackColor = Color.Beige

                Me.Text = "Comparison Reports-Server to Server (web sites and virtual directories)"
                ' The combined mode shows both selection lists and the server labels. It leaves
                ' the selectors where they are and instead makes the panel 12 pixels taller (122
                ' to 134), moving the primary-key controls down 11 pixels (95 to 106 and 92 to
                ' 103).
                ControlsVisibleHierarchical(True, True)
                If Not txtCompareWebSites.Text = NOWEBSITE Then
                    txtCompareWebSites.Clear()
                    txtCompareWebSites.SelectedText = SELECTWEBSITES
                End If
                If Not txtCompareVirDir.Text = NOVIRDIR Then
                    txtCompareVirDir.Clear()
                    txtCompareVirDir.SelectedText = SELECTVIRDIR
                End If
                Panel1.Height = 134
                grpFavorites.Height = 131
                toolTextPrimaryKey.Location = New Point(13, 106)
                toolComboPrimarykey.Location = New Point(77, 103)

            ElseIf gComparisonInfo.IsWholeIISServerWebSiteSelected Then

                comparisonGridviewer.Columns.Add("Web Site(s)", "Web Site(s)")
                comparisonGridviewer.Columns.Add("Properties", "Properties")
                comparisonGridviewer.Columns.Add("Baseline Web Site Values", "Baseline Web Site Values")
                comparisonGridviewer.Columns.Add("Compared Web Site(s) Values", "Compared Web Site(s) Values")

                comparisonGridviewer.Columns.Item("Properties").DefaultCellStyle.BackColor = Color.Beige

                Me.Text = "Comparison Reports-Server to Server (web sites)"

                ControlsVisibleHierarchical(False, True)
                If Not txtCompareWebSites.Text = NOWEBSITE Then
                    txtCompareWebSites.Clear()
                    txtCompareWebSites.SelectedText = SELECTWEBSITES
                End If
                Panel1.Height = 122
                grpFavorites.Height = 119
                toolTextPrimaryKey.Location = New Point(13, 95)
                toolComboPrimarykey.Location = New Point(77, 92)

                txtCompareWebSites.Location = New Point(122, 67)
                cmdImageButton.Location = New Point(332, 67)
                chkListboxforwebsite.Location = New Point(124, 82)
                cmdGo.Location = New Point(355, 66)


            ElseIf gComparisonInfo.IsWholeIISServerVirtualDirSelected Then

                comparisonGridviewer.Columns.Add("Virtual Directorie(s)", "Virtual Directorie(s)")
                comparisonGridviewer.Columns.Add("Properties", "Properties")
                comparisonGridviewer.Columns.Add("Baseline Virtual Directory Values", "Baseline Virtual Directory Values")
                comparisonGridviewer.Columns.Add("Compared Virtual Directorie(s) Values", "Compared Virtual Directorie(s) Values")

                comparisonGridviewer.Columns.Item("Properties").DefaultCellStyle.BackColor = Color.Beige

                Me.Text = "Comparison Reports-Server to Server (virtual directories)"

                ControlsVisibleHierarchical(False, True)
                ' Virtual-directory-only server comparison reuses txtCompareWebSites for its
                ' virtual-directory prompt; txtCompareVirDir stays hidden in this mode.
                If Not txtCompareWebSites.Text = NOVIRDIR Then
                    txtCompareWebSites.Clear()
                    txtCompareWebSites.SelectedText = SELECTVIRDIR
                End If
                Panel1.Height = 122
                grpFavorites.Height = 119
                toolTextPrimaryKey.Location = New Point(13, 95)
                toolComboPrimarykey.Location = New Point(77, 92)

                txtCompareWebSites.Location = New Point(155, 67)
                cmdImageButton.Location = New Point(365, 67)
                chkListboxforwebsite.Location = New Point(157, 82)
                cmdGo.Location = New Point(388, 66)

            End If

            ' Copies the selected report nodes from each root of the web-site report tree into
            ' tvwComparison.
            For reportIndex As Integer = 0 To reportNodeCount - 1
                GetSelectedReports(_reportsTreeview.Nodes.Item(reportIndex), tvwComparison)
            Next reportIndex

            ' The combined mode delays expanding the tree until the virtual-directory reports have
            ' also been added below.
            If Not gComparisonInfo.IsWholeIISServerWebSiteandVirtualDirSelected Then
                tvwComparison.ExpandAll()
            End If

            ' Setting SelectedNode gives the tree an initial selection on the first root. On an
            ' empty tree this step is skipped.
            If (tvwComparison.Nodes.Count <> 0) Then
                tvwComparison.SelectedNode = tvwComparison.Nodes.Item(0)
            End If

            ' These node references are cleared in every mode, so a second GetSelectedReports pass
            ' starts without nodes left over from the first pass.
            _reportHeaderNode = Nothing
            _reportWebSiteSubHeaderNode = Nothing
            _bottomTabNode = Nothing
            _topTabNode = Nothing
            _reportASPSubHeaderNode = Nothing
            ' Only the combined mode appends virtual-directory reports, after the web-site
            ' reports, and then expands the whole tree.
            If gComparisonInfo.IsWholeIISServerWebSiteandVirtualDirSelected Then
                For reportIndex As Integer = 0 To _virtualDirreportsTreeview.Nodes.Count - 1
                    GetSelectedReports(_virtualDirreportsTreeview.Nodes.Item(reportIndex), tvwComparison)
                Next reportIndex
                tvwComparison.ExpandAll()
            End If

        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            _dataBase = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Switches between the one-list and two-list selector layouts, and shows or hides the
    ''' compare-server labels on their own. With two lists, the virtual-directory list, its text box
    ''' and its Go button appear and cmdGo is hidden. With one list, the reverse holds. The web-site
    ''' list stays visible either way.
    ''' </summary>
    Private Sub ControlsVisibleHierarchical(ByVal isVirtualDirectories As Boolean, Optional ByVal isServertoServer As Boolean = False)

        Try
            If isVirtualDirectories Then
                txtCompareVirDir.Visible = True
                chkListboxforVirDir.Visible = True
                chkListboxforwebsite.Visible = True
                cmdImageVirDirButton.Visible = True
                cmdVirDirGo.Visible = True
                cmdGo.Visible = False

            ElseIf Not isVirtualDirectories Then

                txtCompareVirDir.Visible = False
                chkListboxforwebsite.Visible = True
                chkListboxforVirDir.Visible = False
                cmdImageVirDirButton.Visible = False
                cmdVirDirGo.Visible = False
                cmdGo.Visible = True
            End If

            ' Only the server-to-server modes pass True here, so only those modes show the
            ' compared server's label and value.
            If isServertoServer Then
                lblCompareServer.Visible = True
                lblCompareservervalue.Visible = True
            Else
                lblCompareServer.Visible = False
                lblCompareservervalue.Visible = False
            End If
        Catch ex As Exception
            ActiveErrorLogWriter.WriteToLog("frmComparisonReportsData", MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub


End Class
