' Drives a four-step wizard that compares IIS web site and virtual directory settings between a
' baseline server and one or more compared servers. The current step is held only in lblCount.Text
' ("Step 1" to "Step 4"). cmdNext_Click and cmdBack_Click read that text, together with the radio
' buttons and the web site and virtual directory check boxes, to choose which panels, captions and
' trees to show. On Finish, the baseline and compare server dictionaries are filled,
' DataCollectionForSelectedReports walks the chosen report nodes through EnumerateReportsTabs, and
' DisplayComparisondata shows the result. The form-level flags EditOption, EditReportsOption,
' IsCancelComparisonReports and CheckorNotCheck carry state between these handlers.
Imports System.Windows.Forms.Control
Imports System.Security.Principal
Imports System.IO
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports Microsoft.Web.Administration

Partial Public Class frmComparisonReports
    Inherits System.Windows.Forms.Form
    Implements IComparer

#Region "Global Variables"
    'Purpose       : To delete the Baseline data & Compare data from their respective folder if user cancels the comparison preparing

    'Public vrbles using BaseLineSplitData and ComparingServerData

    'Variable to store the TimeStamp value of the Report.
    'Denotes whether any record in parent node 
    'denotes whether any record in bottomtab nodes
#End Region

    ''' <summary>
    ''' Starts the wizard at step 1, with only pnlCompareOptions visible and Back disabled. It
    ''' defaults to the web site option with both check boxes ticked, so a user who clicks Next
    ''' straight away gets a valid combination.
    ''' </summary>
    Private Sub frmComparisonReports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lobjDBSupport As New DBSupport
        Dim strArrayValues() As Object
        Dim lobjDataBase As New DataBase
        Dim strSQL As String
        ' The same three mVariables names are passed for both the Baseline Data folder and the
        ' Compare Data folder below.
        strArrayValues = New Object() {mVariables._webSiteMDBName, mVariables._DotNetMDBName, mVariables._webSiteVirDirMDBName}
        Try
            Me.pnlCompareOptions.Visible = True
            Me.pnlServerSelection.Visible = False
            Me.pnlWholeServer.Visible = False
            Me.pnlReportSelection.Visible = False
            Me.pnlSummary.Visible = False
            Me.cmdBack.Enabled = False

            Me.rdoWebSites.Checked = True
            Me.chkWebSites.Checked = True
            Me.chkVitualDirectories.Checked = True

            ' Refresh repaints the step 1 panel before the wait cursor is set and the database
            ' work begins.
            Me.Refresh()
            Cursor.Current = Cursors.WaitCursor

            strSQL = "select count(*) from tblPowerReports"

            ' InsertValues seeds tblPowerReports from the DBSupport report arrays only when the
            ' table has zero rows in IISGlobalDatabase.mdb. On later loads the count is non-zero,
            ' so existing rows are never inserted twice.
            If lobjDataBase.NumberOfRecords(strSQL, "IISGlobalDatabase.mdb") = 0 Then

                InsertValues(lobjDBSupport.ReportTypeCollection, _
                lobjDBSupport.WebSiteReportID, lobjDBSupport.WebSiteReportCategory, _
                lobjDBSupport.WebSiteReportSubCategory, _
                lobjDBSupport.WebSiteTopTab, lobjDBSupport.WebSiteBottomTab, _
                lobjDBSupport.WebSiteFieldName, lobjDBSupport.WebSiteReportsDescription, lobjDBSupport.TableName)
            End If

            ' The Baseline Data folder is handled first and Compare Data second, each under
            ' applicationPath with the same name array.
            lobjDataBase.GetTableorDeletefromMDB(applicationPath & "\Baseline Data", strArrayValues)

            lobjDataBase.GetTableorDeletefromMDB(applicationPath & "\Compare Data", strArrayValues)

            'Converting the time stamp into a folder name
            _timeStampFoler = FormatDateTime(Now, DateFormat.GeneralDate)
            ' A general date string can contain "/" and ":", which Windows does not allow in
            ' folder names, so they become "-" and ".". For example, a value shaped like d/M/yyyy
            ' h:mm:ss becomes d-M-yyyy h.mm.ss. Separators from other cultures are left as they
            ' are.
            _timeStampFoler = Replace(_timeStampFoler, "/", "-")
            _timeStampFoler = Replace(_timeStampFoler, ":", ".")
        Catch ex As Exception
            ' Exceptions are logged with the form and method name and then swallowed, so the form
            ' still opens. If the failure happened before the timestamp lines ran, _timeStampFoler
            ' is not set during this load.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            lobjDBSupport = Nothing
            lobjDataBase = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Navigation is driven by the exact text of lblCount, so changing those strings anywhere
    ''' breaks both Next and Back. Only one branch runs per click, and each branch moves the label
    ''' forward by exactly one step. Any other label text makes the click do nothing.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        Dim lobjConnectServer As New ConnectServer
        Try
            ' The web site and virtual directory options share pnlServerSelection and differ only
            ' in their captions. The whole-server option also shows pnlWholeServer and brings it
            ' to the front.
            If lblCount.Text = "Step 1" Then
                lblCount.Text = "Step 2"
                If (Me.rdoWebSites.Checked) Then
                    Me.pnlServerSelection.Visible = True
                    Me.pnlWholeServer.Visible = False
                    Me.pnlReportSelection.Visible = False
                    Me.pnlSummary.Visible = False
                    pnlServerSelection.BringToFront()
                    lblSteps.Text = "Step 2 of 4 : Select the Web Site(s) "

                    lblStepsDescription.Text = "Select the baseline web site and the list of web site(s) to be compared against the baseline web site." + Chr(13) + _
                                               "Click + Servers... button to add a server to the list. Click Next to proceed."
                    lblBaseline.Text = "      Baseline Web Site"
                    lblCompare.Text = "      Web Site(s) to be compared"
                    ' When EditOption is set, both server trees are emptied, the flag is reset and
                    ' select-all is unchecked and disabled. EnumerateServers then refills the
                    ' trees from empty. Without the flag, the earlier trees stay in place, and
                    ' EnumerateServers still runs over them.
                    If EditOption = True Then
                        tvwBaseline.Nodes.Clear()
                        tvwCompare.Nodes.Clear()
                        EditOption = False
                        chkSelectAll.Checked = False
                        chkSelectAll.Enabled = False
                    End If
                    EnumerateServers()
                ElseIf Me.rdoVirtualDirectory.Checked Then
                    pnlServerSelection.Visible = True
                    pnlWholeServer.Visible = False
                    pnlReportSelection.Visible = False
                    pnlSummary.Visible = False
                    pnlServerSelection.BringToFront()

                    lblSteps.Text = "Step 2 of 4 : Select the Virtual Directorie(s)"
                    lblStepsDescription.Text = "Select the baseline virtual directory and the list of virtual directorie(s) to be compared against the" & vbCr & "baseline virtual directory. Click + Servers... button to add a server to the list. Click Next to proceed."
                    lblBaseline.Text = "      Baseline Virtual Directory"
                    lblCompare.Text = "      Virtual Directorie(s) to be Compared "
                    If EditOption = True Then
                        tvwBaseline.Nodes.Clear()
                        tvwCompare.Nodes.Clear()
                        EditOption = False
                        chkSelectAll.Checked = False
                        chkSelectAll.Enabled = False
                    End If
                    EnumerateServers()
                ElseIf Me.rdoWholeServer.Checked Then
                    Me.pnlServerSelection.Visible = True
                    Me.pnlWholeServer.Visible = True
                    Me.pnlReportSelection.Visible = False
                    Me.pnlSummary.Visible = False
                    pnlWholeServer.BringToFront()
                    Me.tvwBaselineAndCompare.ImageList = Me.imgWebSiteReports

                    ' Ticking both boxes takes priority over either box alone. Each branch sets
                    ' exactly one of the three Is... flags to True. If neither box is ticked, no
                    ' branch runs and the flags keep their previous values.
                    If Me.chkWebSites.Checked = True And Me.chkVitualDirectories.Checked = True Then
                        lblSteps.Text = "Step 2 of 4 : Select the Web Site(s)/Virtual Directorie(s) to compare"
                        lblStepsDescription.Text = "This step shows the list of web site(s)/virtual directorie(s). Select the web site(s)/virtual directorie(s)" & vbCr & "and click Next to proceed."
                        lblBaselineAndComparedSites.Text = "Select Web Site(s) or Virtual directorie(s)."
                        IsBothWebSiteandVirtualDirectory = True
                        IsWebSiteOnly = False
                        IsVirtualDirectoryOnly = False
                    ElseIf Me.chkWebSites.Checked = True Then
                        lblSteps.Text = "Step 2 of 4 : Select the Web Site(s) to compare"
                        lblStepsDescription.Text = "This step shows the list of web site(s). Select the web site(s) and click Next to proceed."
                        lblBaselineAndComparedSites.Text = "  Select Web Site(s) to compare."
                        IsWebSiteOnly = True
                        IsBothWebSiteandVirtualDirectory = False
                        IsVirtualDirectoryOnly = False
                    ElseIf Me.chkVitualDirectories.Checked = True Then
                        lblSteps.Text = "Step 2 of 4 : Select the virtual directorie(s) to compare"
                        lblStepsDescription.Text = "This step shows the list of virtual directorie(s). Select the virtual directorie(s) and click" & vbCr & "Next to proceed."

                        lblBaselineAndComparedSites.Text = "  Select Virtual directorie(s) to compare."
                        IsVirtualDirectoryOnly = True
                        IsWebSiteOnly = False
                        IsBothWebSiteandVirtualDirectory = False
                    End If
                    ' For the whole-server option, an edit also clears the combined tree and both
                    ' server text boxes, and it disables the excluded-files button until a new
                    ' selection is made.
                    If EditOption = True Then
                        tvwBaselineAndCompare.Nodes.Clear()
                        txtBaseline.Text = String.Empty
                        txtCompare.Text = String.Empty
                        chkSelectWebSiteorVirAll.Checked = False
                        Me.cmdExcludedFiles.Enabled = False
                        EditOption = False
                        chkSelectWebSiteorVirAll.Checked = False
                        chkSelectWebSiteorVirAll.Enabled = False
                    End If
                End If
                ' Every step 1 choice lands on step 2, where going back is allowed, so Back is
                ' enabled and the Next caption is reset.
                cmdBack.Enabled = True
                cmdNext.Text = "&Next>>"


            ElseIf lblCount.Text = "Step 2" Then

                ' A failed check leaves lblCount at "Step 2", so the next click validates again.
                If CheckValidforSecondStep() = False Then
                    Exit Sub
                Else
                    lblCount.Text = "Step 3"
                    Me.pnlServerSelection.Visible = True
                    Me.pnlWholeServer.Visible = True
                    Me.pnlReportSelection.Visible = True
                    Me.pnlSummary.Visible = False
                    pnlReportSelection.BringToFront()
                    lblSteps.Text = "Step 3 of 4 : Select the reports to compare "
                    lblStepsDescription.Text = "This step shows the list of reports. Select the desired reports and click Next to proceed."
                    Dim intTreeviewcount As Integer
                    Dim intindex As Integer

                    ' The report trees are rebuilt only when EditReportsOption is set; otherwise
                    ' step 3 shows the trees from an earlier visit unchanged. cmdBack_Click sets
                    ' this flag to False when leaving step 3, so coming forward again keeps those
                    ' trees unless other code sets the flag.
                    If EditReportsOption = True Then
                        'Method to resize the treeview 
                        Resizetreeview()

                        'If User checks the WebSiteRadioButton.
                        If rdoWebSites.Checked Then
                            ShowWebSiteReports()
                        ElseIf rdoVirtualDirectory.Checked Then
                            ShowVirtualDirectoryTreeview(tvwReportSelection)
                        ElseIf rdoWholeServer.Checked Then

                            ' With both boxes ticked, virtual directory reports go into
                            ' tvwVirtualReports, and only those nodes are passed to
                            ' ChangeTreeviewImageKeycheck here. DataCollectionForSelectedReports
                            ' later reads virtual directory reports from that same tree for this
                            ' combination.
                            If chkWebSites.Checked = True And chkVitualDirectories.Checked = True Then
                                ShowWebSiteReports()
                                ShowVirtualDirectoryTreeview(tvwVirtualReports)
                                intTreeviewcount = tvwVirtualReports.Nodes.Count
                                For intindex = 0 To intTreeviewcount - 1
                                    ChangeTreeviewImageKeycheck(tvwVirtualReports.Nodes(intindex))
                                Next


                            ElseIf chkWebSites.Checked = True Then
                                ShowWebSiteReports()
                            ElseIf chkVitualDirectories.Checked = True Then
                                ShowVirtualDirectoryTreeview(tvwReportSelection)
                            End If
                        End If
                        ' Every top-level node of tvwReportSelection goes through
                        ' ChangeTreeviewImageKeycheck, whichever option filled the tree. The flag
                        ' is cleared afterwards so the next arrival at step 3 does not rebuild the
                        ' trees.
                        intTreeviewcount = tvwReportSelection.Nodes.Count
                        For intindex = 0 To intTreeviewcount - 1
                            ChangeTreeviewImageKeycheck(tvwReportSelection.Nodes(intindex))
                        Next
                        cmdBack.Enabled = True
                        cmdNext.Text = "&Next>>"
                        EditReportsOption = False
                    End If
                End If
            ElseIf lblCount.Text = "Step 3" Then

                ' Only a passing step 3 check reaches the summary, where the Next caption becomes
                ' Finish.
                If CheckValidforthridStep() = False Then
                    Exit Sub
                Else

                    lblCount.Text = "Step 4"
                    lblSteps.Text = "Step 4 of 4 : Summary "
                    lblStepsDescription.Text = "This step shows the summary information provided in the previous steps. Verify the displayed " + _
                                                Chr(13) + "information. To change any of the settings, click Back. To generate the report, click Finish."
                    ' Clearing the box first means it holds only what Displaysummaryreports writes
                    ' for this visit, even after going back and forward several times.
                    rxtSummary.Clear()
                    Me.pnlServerSelection.Visible = True
                    Me.pnlWholeServer.Visible = True
                    Me.pnlReportSelection.Visible = True
                    Me.pnlSummary.Visible = True
                    pnlSummary.BringToFront()
                    cmdNext.Text = "&Finish"
                    Displaysummaryreports()
                    cmdBack.Enabled = True
                    chkSelectAll.Enabled = False
                End If

            ElseIf lblCount.Text = "Step 4" Then
                'For Disabling next and Back Button So that when user click the finsh button the report willbe created.
                cmdNext.Enabled = False
                ' Both buttons are disabled before the long collection starts, and this method
                ' never re-enables them.
                cmdBack.Enabled = False

                ' For these two options, the server dictionaries are rebuilt from the trees. They
                ' are cleared first because Dictionary.Add throws on a key left over from an
                ' earlier Finish.
                If Me.rdoWebSites.Checked = True Or Me.rdoVirtualDirectory.Checked = True Then

                    objBaselineserverName.Clear()
                    EnumerateBaselineorCompareServer(tvwBaseline, objBaselineserverName)

                    objCompareserverName.Clear()
                    EnumerateBaselineorCompareServer(tvwCompare, objCompareserverName)

                    DataCollectionForSelectedReports()

                ElseIf Me.rdoWholeServer.Checked = True Then

                    ' For the whole-server option, each dictionary holds exactly one entry: the
                    ' trimmed text box value, used as both key and value.
                    objBaselineserverName.Clear()
                    objBaselineserverName.Add(Trim(txtBaseline.Text), Trim(txtBaseline.Text))

                    objCompareserverName.Clear()
                    objCompareserverName.Add(Trim(txtCompare.Text), Trim(txtCompare.Text))

                    ' Both branches make the same call, because DataCollectionForSelectedReports
                    ' reads the check boxes itself. If neither box is ticked, no data is
                    ' collected, but DisplayComparisondata still runs.
                    If Me.chkWebSites.Checked = True And Me.chkVitualDirectories.Checked = True Then
                        DataCollectionForSelectedReports()
                    ElseIf Me.chkWebSites.Checked = True Or Me.chkVitualDirectories.Checked = True Then
                        ' Either web sites or Virtual directories . So no need to check.Just go in any method
                        DataCollectionForSelectedReports()
                    End If
                End If
                ' DisplayComparisondata runs even when collection returned early because of a
                ' cancel. _isCancelledPreparing is then reset for the next run.
                DisplayComparisondata()
                _isCancelledPreparing = False

            End If
        Catch ex As Exception
            ' If the failure comes after the buttons were disabled, they stay disabled.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            lobjConnectServer = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reverses cmdNext_Click by one step, again keyed on lblCount. Each branch lowers the label,
    ''' and ElseIf ensures a single click never falls through two steps. At "Step 1" nothing runs,
    ''' and Back is disabled there anyway.
    ''' </summary>
    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        Dim lobjConnectServer As New ConnectServer
        Try
            If lblCount.Text = "Step 3" Then

                lblCount.Text = "Step 2"
                ' The baseline and compare captions are not reset here; they keep the text
                ' cmdNext_Click set for the same option on the way forward.
                If (Me.rdoWebSites.Checked) Then
                    Me.pnlServerSelection.Visible = True
                    Me.pnlWholeServer.Visible = False
                    Me.pnlReportSelection.Visible = False
                    Me.pnlSummary.Visible = False
                    pnlServerSelection.BringToFront()
                    lblSteps.Text = "Step 2 of 4 : Select the Web Site(s) "

                    lblStepsDescription.Text = "Select the baseline web site and the list of web site(s) to be compared against the baseline web site." + Chr(13) + _
                                               "Click + Servers... button to add a server to the list. Click Next to proceed."
                    cmdNext.Text = "&Next>>"

                ElseIf Me.rdoVirtualDirectory.Checked Then

                    pnlServerSelection.Visible = True
                    pnlWholeServer.Visible = False
                    pnlReportSelection.Visible = False
                    pnlSummary.Visible = False
                    pnlServerSelection.BringToFront()

                    lblSteps.Text = "Step 2 of 4 : Select the Virtual Directorie(s)"
                    lblStepsDescription.Text = "Select the baseline virtual directory and the list of virtual directorie(s) to be compared against the" & vbCr & "baseline virtual directory. Click + Servers... button to add a server to the list. Click Next to proceed."

                    cmdBack.Enabled = True
                    cmdNext.Text = "&Next>>"

                ElseIf Me.rdoWholeServer.Checked Then
                    Me.pnlServerSelection.Visible = True
                    Me.pnlWholeServer.Visible = True
                    Me.pnlReportSelection.Visible = False
                    Me.pnlSummary.Visible = False
                    pnlWholeServer.BringToFront()
                    Me.tvwBaselineAndCompare.ImageList = Me.imgWebSiteReports

                    If Me.chkWebSites.Checked = True And Me.chkVitualDirectories.Checked = True Then
                        lblSteps.Text = "Step 2 of 4 : Select the Web Site(s)/Virtual Directorie(s) to compare"
                        lblStepsDescription.Text = "This step shows the list of web site(s)/virtual directorie(s). Select the web site(s)/virtual directorie(s)" & vbCr & "and click Next to proceed."
                    ElseIf Me.chkWebSites.Checked = True Then
                        lblSteps.Text = "Step 2 of 4 : Select the Web Site(s) to compare"
                        lblStepsDescription.Text = "This step shows the list of web site(s). Select the web site(s) and click Next to proceed."
                    ElseIf Me.chkVitualDirectories.Checked = True Then
                        lblSteps.Text = "Step 2 of 4 : Select the virtual directorie(s) to compare"
                        lblStepsDescription.Text = "This step shows the list of virtual directorie(s). Select the virtual directorie(s) and click" & vbCr & "Next to proceed."
                    End If
                End If
                ' Clearing this flag means a later Next from step 2 shows the existing report
                ' trees instead of rebuilding them.
                EditReportsOption = False
                cmdNext.Text = "&Next>>"

            ElseIf lblCount.Text = "Step 4" Then
                lblCount.Text = "Step 3"
                Me.pnlServerSelection.Visible = True
                Me.pnlWholeServer.Visible = True
                Me.pnlReportSelection.Visible = True
                Me.pnlSummary.Visible = False
                pnlReportSelection.BringToFront()
                lblSteps.Text = "Step 3 of 4 : Select the reports to compare "
                lblStepsDescription.Text = "This step shows the list of reports. Select the desired reports and click Next to proceed."
                cmdBack.Enabled = True
                cmdNext.Text = "&Next>>"

            ElseIf lblCount.Text = "Step 2" Then
                ' Returning to step 1 shows only the options panel and disables Back again.
                lblCount.Text = "Step 1"
                lblSteps.Text = "Step 1 of 4 : Select the Comparison option"
                lblStepsDescription.Text = "Select the desired comparison option to compare a set of web sites or virtual directories" & vbCr & "OR all web sites / virtual directories in IIS server. Click Next to proceed."
                Me.pnlCompareOptions.Visible = True
                Me.pnlServerSelection.Visible = False
                Me.pnlWholeServer.Visible = False
                Me.pnlReportSelection.Visible = False
                Me.pnlSummary.Visible = False
                cmdBack.Enabled = False
                cmdNext.Text = "&Next>>"
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            lobjConnectServer = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Any exception during closing is logged and swallowed.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only top-level nodes whose ImageKey is "Server" are considered. CheckVirtualDirectories must
    ''' leave CheckorNotCheck as "Check" for a server's text to be added. The flag is then reset to
    ''' an empty string, so each server must set it again on its own. A duplicate server text makes
    ''' Add throw, which is logged and ends the loop early.
    ''' </summary>
    Private Sub EnumerateBaselineorCompareServer(ByVal tvwNode As TreeView, ByRef dicCommon As Dictionary(Of String, String))
        Try
            'variable to store the count of webservers selected
            Dim intServercount As Integer = tvwNode.Nodes.Count
            Dim intRow As Integer
            For intRow = 0 To intServercount - 1
                If tvwNode.Nodes(intRow).ImageKey = "Server" Then
                    CheckVirtualDirectories(tvwNode.Nodes(intRow))
                    If Me.CheckorNotCheck = "Check" Then
                        Me.CheckorNotCheck = ""
                        dicCommon.Add(tvwNode.Nodes(intRow).Text, tvwNode.Nodes(intRow).Text)
                    End If
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For the chosen option, this method fills the baseline and compare site or virtual directory
    ''' dictionaries from the selected tree nodes and sets _ServerName. It then passes each
    ''' top-level report node, with a category name, to EnumerateReportsTabs. The cancel flag is
    ''' checked before each report node.
    ''' </summary>
    Private Sub DataCollectionForSelectedReports()
        Try

            If rdoWebSites.Checked Then
                ' The baseline dictionary is replaced on every pass, and the compare dictionary is
                ' refilled from all compare servers. With baseline servers A then B, the report
                ' loop below therefore sees only B's sites, and _ServerName is B.
                For Each selectedNodeBaseline As KeyValuePair(Of String, String) In objBaselineserverName
                    _ServerName = selectedNodeBaseline.Value
                    objCommonBaselineSite = Nothing
                    objCommonBaselineSite = New Dictionary(Of String, String)
                    ' The dictionary key is the node text collected by
                    ' EnumerateBaselineorCompareServer, but Nodes(key) looks nodes up by Name. The
                    ' lookup works only when each server node's Name equals its Text.
                    RetrieveSelectedNodes(tvwBaseline.Nodes(selectedNodeBaseline.Key), objCommonBaselineSite)
                    objCommonCompareSite.Clear()
                    For Each selectedNodeCompare As KeyValuePair(Of String, String) In objCompareserverName
                        RetrieveSelectedNodes(tvwCompare.Nodes(selectedNodeCompare.Key), objCommonCompareSite)
                    Next

                Next

                Dim reportNodeWebSites As TreeNode
                For Each reportNodeWebSites In tvwReportSelection.Nodes

                    ' The flag is reset before returning so the next run does not stop at once.
                    ' Reports already passed to EnumerateReportsTabs are not undone.
                    If IsCancelComparisonReports = True Then
                        IsCancelComparisonReports = False
                        Exit Sub
                    End If
                    EnumerateReportsTabs(reportNodeWebSites, "Web Sites Reports")
                Next
            ElseIf rdoVirtualDirectory.Checked Then
                For Each selectedNodeBaseline As KeyValuePair(Of String, String) In objBaselineserverName
                    _ServerName = selectedNodeBaseline.Value
                    ' For virtual directories, the shared dictionaries are cleared rather than
                    ' replaced, which leaves the same contents for the report loop.
                    objCommonBaselineVirDir.Clear()
                    RetrieveSelectedNodes(tvwBaseline.Nodes(selectedNodeBaseline.Key), objCommonBaselineVirDir)
                    objCommonCompareSiteVirDir.Clear()
                    For Each selectedNodeCompare As KeyValuePair(Of String, String) In objCompareserverName
                        RetrieveSelectedNodes(tvwCompare.Nodes(selectedNodeCompare.Key), objCommonCompareSiteVirDir)
                    Next
                Next
                Dim reportNodeVirDir As TreeNode
                For Each reportNodeVirDir In tvwReportSelection.Nodes

                    If IsCancelComparisonReports = True Then
                        IsCancelComparisonReports = False
                        Exit Sub
                    End If
                    EnumerateReportsTabs(reportNodeVirDir, "Virtual Directories Reports")
                Next

            ElseIf rdoWholeServer.Checked Then

                ' strWholeName must equal the Name of the top-level node in tvwBaselineAndCompare.
                ' It is chosen from the same check box combination used for the step 2 captions.
                Dim strWholeName As String = String.Empty
                If Me.chkWebSites.Checked = True And Me.chkVitualDirectories.Checked = True Then
                    strWholeName = "Web Sites and Virtual Directories"
                ElseIf Me.chkWebSites.Checked = True Then
                    strWholeName = "Web Sites"
                ElseIf Me.chkVitualDirectories.Checked = True Then
                    strWholeName = "Virtual Directories"
                End If

                ' With both boxes ticked, collection runs in two phases: web sites first with
                ' IsWebsiteforWholeIISServer set, then virtual directories with the flags swapped.
                ' Baseline and compare both read the same tree root and differ only by server name
                ' and temp dictionary.
                If Me.chkWebSites.Checked = True And Me.chkVitualDirectories.Checked = True Then
                    IsWebsiteforWholeIISServer = True
                    IsVirDirForWholeIISServer = False
                    objCommonBaselineSite = Nothing
                    objCommonBaselineSite = New Dictionary(Of String, String)
                    RetrieveSelectedNodesforWholeIISServer(tvwBaselineAndCompare.Nodes(strWholeName), objCommonBaselineSite, objtempBaselineSite, Trim(txtBaseline.Text))
                    objCommonCompareSite.Clear()
                    RetrieveSelectedNodesforWholeIISServer(tvwBaselineAndCompare.Nodes(strWholeName), objCommonCompareSite, objtempCompareSite, Trim(txtCompare.Text))
                    _ServerName = Trim(txtBaseline.Text)

                    Dim reportNodeWebSites As TreeNode
                    For Each reportNodeWebSites In tvwReportSelection.Nodes

                        If IsCancelComparisonReports = True Then
                            IsCancelComparisonReports = False
                            ' As with the other cancel checks, the code leaves the method, so the
                            ' virtual directory phase below does not run after a cancel.
                            Exit Sub
                        End If
                        EnumerateReportsTabs(reportNodeWebSites, "Web Sites Reports")
                    Next

                    IsWebsiteforWholeIISServer = False
                    IsVirDirForWholeIISServer = True
                    ' The parent-node and bottom-tab markers are cleared so the virtual directory
                    ' phase does not inherit values left by the web site phase.
                    _isbottomTab = False
                    _parentNode = String.Empty
                    objCommonBaselineVirDir.Clear()
                    RetrieveSelectedVirDirforWholeIISServer(tvwBaselineAndCompare.Nodes(strWholeName), objCommonBaselineVirDir, objtempBaselineVirDir, Trim(txtBaseline.Text))
                    objCommonCompareSiteVirDir.Clear()
                    RetrieveSelectedVirDirforWholeIISServer(tvwBaselineAndCompare.Nodes(strWholeName), objCommonCompareSiteVirDir, objtempCompareVirDir, Trim(txtCompare.Text))
                    _ServerName = Trim(txtBaseline.Text)

                    Dim reportNodeVirDir As TreeNode
                    ' In this combination, virtual directory reports live in tvwVirtualReports,
                    ' matching where step 3 placed them.
                    For Each reportNodeVirDir In tvwVirtualReports.Nodes

                        If IsCancelComparisonReports = True Then
                            IsCancelComparisonReports = False
                            Exit Sub
                        End If
                        EnumerateReportsTabs(reportNodeVirDir, "Virtual Directories Reports")
                    Next
                ElseIf Me.chkWebSites.Checked = True Then
                    IsWebsiteforWholeIISServer = True
                    IsVirDirForWholeIISServer = False
                    objCommonBaselineSite = Nothing
                    objCommonBaselineSite = New Dictionary(Of String, String)
                    RetrieveSelectedNodesforWholeIISServer(tvwBaselineAndCompare.Nodes(strWholeName), objCommonBaselineSite, objtempBaselineSite, Trim(txtBaseline.Text))
                    objCommonCompareSite.Clear()
                    RetrieveSelectedNodesforWholeIISServer(tvwBaselineAndCompare.Nodes(strWholeName), objCommonCompareSite, objtempCompareSite, Trim(txtCompare.Text))
                    _ServerName = Trim(txtBaseline.Text)

                    Dim reportNodeWebSites As TreeNode
                    For Each reportNodeWebSites In tvwReportSelection.Nodes

                        If IsCancelComparisonReports = True Then
                            IsCancelComparisonReports = False
                            Exit Sub
                        End If
                        EnumerateReportsTabs(reportNodeWebSites, "Web Sites Reports")
                    Next
                ElseIf Me.chkVitualDirectories.Checked = True Then
                    IsWebsiteforWholeIISServer = False
                    IsVirDirForWholeIISServer = True
                    objCommonBaselineVirDir.Clear()
                    RetrieveSelectedVirDirforWholeIISServer(tvwBaselineAndCompare.Nodes(strWholeName), objCommonBaselineVirDir, objtempBaselineVirDir, Trim(txtBaseline.Text))
                    objCommonCompareSiteVirDir.Clear()
                    RetrieveSelectedVirDirforWholeIISServer(tvwBaselineAndCompare.Nodes(strWholeName), objCommonCompareSiteVirDir, objtempCompareVirDir, Trim(txtCompare.Text))
                    _ServerName = Trim(txtBaseline.Text)

                    Dim reportNodeVirDir As TreeNode
                    ' With only the virtual directory box ticked, step 3 placed the reports in
                    ' tvwReportSelection, so that is the tree read here.
                    For Each reportNodeVirDir In tvwReportSelection.Nodes

                        If IsCancelComparisonReports = True Then
                            IsCancelComparisonReports = False
                            Exit Sub
                        End If
                        EnumerateReportsTabs(reportNodeVirDir, "Virtual Directories Reports")
                    Next
                End If 'End If chk
            End If 'If rdo
        Catch ex As Exception
            ' Any exception is logged and swallowed. Dictionaries and report data filled before
            ' the failure are left as they are for DisplayComparisondata.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

End Class
