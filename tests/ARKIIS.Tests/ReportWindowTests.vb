Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.ARKIIS
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Xunit

' The report windows as a user runs them from the main window, on the IIS stand-in's sample
' servers WEB01 and WEB02 (a copy of stubs/iis, which some tests change).
' The tests start behind the licence check: the main window is shown as it is once
' MainForm.OnShown has passed it, so OnShown (the check) is not run.
Public Class ReportWindowTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so every test gets its own data
    ''' folder, its own copy of the sample configuration and its own database.
    ''' </summary>
    Private ReadOnly dataFolder As String = NewDataFolder("reports")
    ''' <summary>
    ''' The tests that change server configuration rewrite files under this copy, never the
    ''' checked-in originals.
    ''' </summary>
    Private ReadOnly iisRoot As String = Path.Combine(dataFolder, "iis")
    Private ReadOnly writer As IErrorLogWriter
    Private ReadOnly main As MainForm
    ''' <summary>
    ''' This holds the text of every message box that Click answered, in order. Tests compare the
    ''' whole list, so an unexpected box makes them fail.
    ''' </summary>
    Private ReadOnly messages As New List(Of String)
    ''' <summary>
    ''' Field initializers run before the constructor changes the current directory, so this keeps
    ''' the original directory for Dispose to restore.
    ''' </summary>
    Private ReadOnly startFolder As String = Environment.CurrentDirectory

    Public Sub New()
        Dim checkout As String = AppDomain.CurrentDomain.BaseDirectory
        ' Climbs one parent folder at a time from the test binaries until it reaches the folder
        ' that contains stubs/iis.
        Do Until Directory.Exists(Path.Combine(checkout, "stubs", "iis"))
            checkout = Path.GetDirectoryName(checkout.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        For Each file As String In Directory.GetFiles(Path.Combine(checkout, "stubs", "iis"), "*", SearchOption.AllDirectories)
            ' The source root is cut off the front of each path so the layout below it is kept;
            ' for example, stubs/iis/WEB01/applicationHost.config becomes
            ' iisRoot/WEB01/applicationHost.config, the file that the refresh tests rewrite.
            Dim copy As String = iisRoot & file.Substring(Path.Combine(checkout, "stubs", "iis").Length)
            Directory.CreateDirectory(Path.GetDirectoryName(copy))
            System.IO.File.Copy(file, copy)
        Next
        ' The variable points at the copied folder, and Dispose clears it again.
        Environment.SetEnvironmentVariable("ARKIIS_IIS_ROOT", iisRoot)
        ' The program's start makes the data folder the current one (ADODB opens the report databases by name).
        Environment.CurrentDirectory = dataFolder
        ' The log writer is opened before the database and the forms, and Dispose closes it.
        writer = ErrorLog.CreateErrorLogWriter(LogFileType.TextFile)
        writer.ErrorLogPath = dataFolder
        Dim db As New DataBase()
        Assert.True(db.CheckandCreateDB(dataFolder, False))
        ' WEB01 and WEB02 are the two servers whose rows the reports list.
        db.AddServerToDB(New List(Of String)({"WEB01", "WEB02"}))
        ' Reading My.Forms.MainForm creates the default instance, the same object that the
        ' program's code reaches as MainForm.
        main = DirectCast(MyForms().GetType().GetProperty("MainForm").GetValue(MyForms(), Nothing), MainForm)
        ShownRaised.SetValue(main, True)
        main.Show()
    End Sub

    ''' <summary>
    ''' Default forms are disposed first, then the log is closed, and the current directory is
    ''' restored before the data folder is deleted, because the data folder stays current until
    ''' then.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As PropertyInfo In MyForms().GetType().GetProperties()
            ' The m_ field is checked before the property is set, since reading the property would
            ' create a form just to dispose it. Setting a default instance to Nothing disposes it.
            If MyForms().GetType().GetField("m_" & form.Name) IsNot Nothing AndAlso MyForms().GetType().GetField("m_" & form.Name).GetValue(MyForms()) IsNot Nothing Then form.SetValue(MyForms(), Nothing, Nothing)
        Next
        ErrorLog.CloseErrorLogWriter(writer)
        Environment.SetEnvironmentVariable("ARKIIS_IIS_ROOT", Nothing)
        Environment.CurrentDirectory = startFolder
        File.Delete(InstallStateFile)
        Directory.Delete(dataFolder, True)
    End Sub

    ' Mono's mark that a form's Shown has been raised (OnShown run to its end).
    Private Shared ReadOnly ShownRaised As FieldInfo = GetType(Form).GetField("shown_raised", BindingFlags.Instance Or BindingFlags.NonPublic)

    ' The program's default form instances (My.Forms), which its code reaches as MainForm, frmAdvancedFilter ...
    Private Shared Function MyForms() As Object
        ' MyProject and its Forms property are not public, so they are reached by reflection each
        ' time this is called.
        Return GetType(MainForm).Assembly.GetType("Pelvera.ARKIIS.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing, Nothing)
    End Function

    ' A control or field of a window (the designer's controls are Friend to the program).
    Private Shared Function Part(ByVal window As Object, ByVal name As String) As Object
        ' A field is tried first and then a property. If neither exists, GetValue is called on
        ' Nothing and throws. The result is returned as Object, so callers use its members
        ' late-bound.
        Dim field As FieldInfo = window.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        If field IsNot Nothing Then Return field.GetValue(window)
        Return window.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(window, Nothing)
    End Function

    Private Function Report() As Form
        ' Tests call this straight after opening a report, taking the last of the main window's
        ' MDI children as the new window.
        Return main.MdiChildren.Last()
    End Function

    ' The grid's rows as "cell|cell|..." over the given columns.
    Private Function Rows(ByVal window As Form, ByVal ParamArray columns As String()) As List(Of String)
        ' Cells are read by column name, and Convert.ToString turns Nothing or DBNull into "". For
        ' example, a binding with no port gives "WEB01|Default Web Site||808:*".
        Dim grid As DataGridView = Part(window, If(TypeOf window Is ApplicationPools, "AppPoolDataGrid", "DataGrid"))
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", columns.Select(Function(c) Convert.ToString(r.Cells(c).Value)))).ToList()
    End Function

    Private Sub Tab(ByVal window As Form, ByVal tabControl As String, ByVal text As String)
        Dim tabs As TabControl = Part(window, tabControl)
        ' First throws when no tab has that text. SelectTab changes the selected tab just as a
        ' user's click would.
        tabs.SelectTab(tabs.TabPages.Cast(Of TabPage)().First(Function(p) p.Text = text))
    End Sub

    ' A user's click on a tree node ("WEB01|Default Web Site|shop"), the nodes above it expanded.
    Private Shared Sub SelectNode(ByVal tree As TreeView, ByVal path As String)
        Dim node As TreeNode = Nothing
        Dim nodes As TreeNodeCollection = tree.Nodes
        ' Names are matched by prefix, so "Production" finds "Production (3)". Each parent is
        ' expanded before its children are searched, as a user would expand it.
        For Each name As String In path.Split("|"c)
            If node IsNot Nothing Then node.Expand()
            node = nodes.Cast(Of TreeNode)().First(Function(n) n.Text.StartsWith(name))
            nodes = node.Nodes
        Next
        tree.SelectedNode = node
        ' AfterSelect is raised with TreeViewAction.ByMouse so the window's handlers see a mouse
        ' selection.
        GetType(TreeView).GetMethod("OnAfterSelect", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tree, {New TreeViewEventArgs(node, TreeViewAction.ByMouse)})
    End Sub

    Private Shared Sub Pick(ByVal combo As Object, ByVal text As String)
        ' Items are compared by their text, and an unknown text gives IndexOf -1, which leaves
        ' nothing selected.
        combo.SelectedIndex = DirectCast(combo.Items, IEnumerable).Cast(Of Object)().Select(Function(i) i.ToString()).ToList().IndexOf(text)
    End Sub

    ' Clicks a button or menu item and does, in the modal windows it opens, what the user does: each
    ' step runs once its window is the top one and shown; message boxes are answered Yes (else OK) and
    ' their text kept in messages. A window still open after 30 seconds is closed, and the steps not
    ' done fail the test.
    Private Sub Click(ByVal target As Object, ByVal ParamArray steps As (Window As String, Act As Action(Of Form))())
        ' Steps are taken in order from this queue, and each is removed only when it is started.
        Dim pending As New Queue(Of (Window As String, Act As Action(Of Form)))(steps)
        ' A Windows Forms timer ticks on the UI thread, so it keeps firing inside the message
        ' loops of modal dialogs while PerformClick is blocked.
        Dim timer As New Timer() With {.Interval = 50}
        Dim deadline As Date = Date.Now.AddSeconds(30)
        Dim failure As Exception = Nothing
        AddHandler timer.Tick, Sub()
                                   ' The top window is the last open form that is both modal and
                                   ' visible. The main window and the MDI report windows are never
                                   ' picked.
                                   Dim top As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                   If top Is Nothing Then Return
                                   If Date.Now > deadline Then
                                       top.Close()
                                   ElseIf top.GetType().Name = "MessageBoxForm" Then
                                       messages.Add(CStr(top.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(top)))
                                       ' Sorting by "not Yes" puts a Yes button first (False sorts
                                       ' before True). A box with only OK has that single button
                                       ' to click.
                                       top.Controls.OfType(Of Button)().OrderBy(Function(b) b.Text <> "&Yes" And b.Text <> "Yes").First().PerformClick()
                                   ElseIf pending.Count > 0 AndAlso top.Name = pending.Peek().Window AndAlso CBool(ShownRaised.GetValue(top)) Then
                                       Dim [step] = pending.Dequeue()
                                       ' The step is posted with BeginInvoke, so it runs from the
                                       ' dialog's message loop after the tick returns, not inside
                                       ' the tick. A step that opens another dialog then blocks
                                       ' there while later ticks serve that dialog.
                                       top.BeginInvoke(New Action(Sub()
                                                                      Try
                                                                          [step].Act(top)
                                                                      Catch ex As Exception
                                                                          ' The exception is kept and the dialog closed so its
                                                                          ' modal loop ends and PerformClick can return; the
                                                                          ' exception is thrown again afterwards.
                                                                          failure = ex
                                                                          top.Close()
                                                                      End Try
                                                                  End Sub))
                                   End If
                               End Sub
        timer.Start()
        Try
            ' PerformClick returns only after every modal dialog the click opened has closed. A
            ' report window opens as an MDI child, so it does not block.
            If TypeOf target Is ToolStripItem Then DirectCast(target, ToolStripItem).PerformClick() Else DirectCast(target, Button).PerformClick()
            ' Lets messages queued by the click be handled before the test reads the windows.
            Application.DoEvents()
        Finally
            ' Disposing in Finally stops a failing click from leaving the timer ticking into later
            ' steps.
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception("A step in a dialog failed", failure)
        ' A step still queued means its window never came up as the top shown dialog.
        Assert.Empty(pending)
    End Sub

    Private Function Menu(ByVal name As String) As ToolStripItem
        ' The main window's menu items are among its designer controls.
        Return Part(main, name)
    End Function

    <Fact>
    Public Sub WebSitesReportShowsEachLevelOfTheServersConfiguration()
        ' With no steps, the click only opens the report window.
        Click(Menu("WebSitesSettingsToolStripMenuItem"))
        Dim sites As Form = Report()
        ' There is one row for each binding. Default Web Site has three bindings, and the third
        ' has binding information but no TCP port.
        Assert.Equal({"WEB01|Default Web Site|80|", "WEB01|Default Web Site|443|", "WEB01|Default Web Site||808:*", "WEB01|Intranet|8080|", "WEB01|Extranet|81|"},
                     Rows(sites, "Server name", "Web Site Name", "TCP Port", "Binding Information"))
        ' The top tab picks the settings area, and the bottom tab picks a section inside it.
        Tab(sites, "TopTab", "Authentication")
        Tab(sites, "bottomTab", "Basic Authentication")
        Assert.Equal({"Default Web Site|False|", "Intranet|True|EXAMPLE", "Extranet|False|"}, Rows(sites, "Web Site Name", "Enabled", "Realm"))

        ' Selecting a node narrows the grid to that level, here the shop application.
        SelectNode(Part(sites, "websiteTree"), "WEB01|Default Web Site|shop")
        Tab(sites, "TopTab", "General")
        Assert.Equal({"Default Web Site/shop|ShopPool|http,https"}, Rows(sites, "Directory Path", "Application Pool", "Enabled Protocols"))
        SelectNode(Part(sites, "websiteTree"), "WEB01|Default Web Site|Virtual Directories|images")
        Tab(sites, "TopTab", "Directory Browsing")
        Assert.Equal({"images|True|True"}, Rows(sites, "Directory Name", "Enabled", "Long date"))
        SelectNode(Part(sites, "websiteTree"), "WEB01|Extranet")
        Tab(sites, "TopTab", "Failed Request Tracing")
        ' With no data for the site, the grid shows one row whose first column reads "No data
        ' available".
        Assert.Equal({"No data available"}, Rows(sites, "Server name"))

        ' A second report window opens, so Report() now returns it.
        Click(Menu("DotNetSettingsToolStripMenuItem"))
        Dim dotNet As Form = Report()
        ' Selecting a server node lists that server's sites.
        SelectNode(Part(dotNet, "websiteTree"), "WEB02")
        Tab(dotNet, "TopTab", "Trust Levels")
        Assert.Equal({"WEB02|Default Web Site|Full", "WEB02|Intranet|High", "WEB02|Reports|Full"}, Rows(dotNet, "Server name", "Web Site Name", "Level"))
    End Sub

    <Fact>
    Public Sub ApplicationPoolsReportShowsEachPoolsSettings()
        Click(Menu("ApplicationPoolToolStripMenuItem"))
        Dim pools As Form = Report()
        Assert.Equal({"DefaultAppPool|v4.0|Integrated|1000", "ShopPool|v2.0|Classic|2000", "IntranetPool|v4.0|Integrated|1000", "ExtranetPool|v4.0|Integrated|1000"},
                     Rows(pools, "Application Pool Name", "DOT NET Framework Version", "Managed Pipeline Mode", "Queue Length"))
        ' This tree's nodes are looked up by key, not by text prefix as in SelectNode.
        Part(pools, "AppPoolTree").Nodes("WEB01").Expand()
        Part(pools, "AppPoolTree").SelectedNode = Part(pools, "AppPoolTree").Nodes("WEB01").Nodes("ShopPool")
        Tab(pools, "AppPoolTab", "Process Model")
        Assert.Equal({"ShopPool|SpecificUser|WEB01\shopsvc|45|2"}, Rows(pools, "Application Pool Name", "Identity", "Identity SpecificUser Credentials", "Idle Time-out (minutes)", "Maximum Worker Processes"))
        Tab(pools, "AppPoolTab", "Recycling")
        Tab(pools, "AppPoolRecycleTab", "Periodic Restart")
        ' There is one row for each specific restart time, and each row repeats the pool's request
        ' limit.
        Assert.Equal({"ShopPool|100000|03:00:00", "ShopPool|100000|15:30:00"}, Rows(pools, "Application Pool Name", "Request Limit", "Specific Times"))
    End Sub

    ' The quick filter of the report window: field, operator, value, then Go.
    Private Sub QuickFilter(ByVal window As Form, ByVal field As String, ByVal op As String, ByVal value As String)
        ' The field combo lists names in brackets, such as "[TCP Port]".
        Pick(Part(window, "cmbSelectedField"), "[" & field & "]")
        Pick(Part(window, "cmbSelectedOperators"), op)
        Part(window, "txtEnteredValue").Text = value
        ' Clicked with no steps; any message box is still answered and recorded.
        Click(Part(window, "cmdGo"))
    End Sub

    <Fact>
    Public Sub QuickFilterNarrowsTheReportUntilCleared()
        Click(Menu("WebSitesSettingsToolStripMenuItem"))
        Dim sites As Form = Report()
        ' The host headers of Intranet and Extranet contain "example"; Default Web Site's do not.
        QuickFilter(sites, "Host Header Name", "contains", "example")
        Assert.Equal({"Intranet|8080", "Extranet|81"}, Rows(sites, "Web Site Name", "TCP Port"))
        Assert.Equal("Filter: [Host Header Name] contains 'example' (Quick Filter)", Part(sites, "mnuFilterStatus").Text)
        ' Switching to another tab and back shows whether the quick filter is applied again.
        Tab(sites, "TopTab", "CGI")
        Tab(sites, "TopTab", "General")
        Assert.Equal({"Intranet|8080", "Extranet|81"}, Rows(sites, "Web Site Name", "TCP Port"))

        ' Go with no operator chosen leaves the report as it is.
        QuickFilter(sites, "TCP Port", "---Select Operator---", "80")
        Assert.Equal(2, Rows(sites, "TCP Port").Count)
        Click(Part(sites, "cmdClear"))
        ' Clear brings back all five binding rows.
        Assert.Equal(5, Rows(sites, "TCP Port").Count)
        Assert.Equal("Filter: Not Applied", Part(sites, "mnuFilterStatus").Text)
    End Sub

    ' In the advanced filter dialog: the filter's name, its fields (Select Fields), its conditions (the first added, the others ORed), Save.
    Private Function FilterSteps(ByVal name As String, ByVal fields As String(), ByVal ParamArray conditions As (Field As String, Op As String, Value As String)()) As (String, Action(Of Form))()
        ' The result holds up to three steps: index 0 names the filter, index 1 (only when fields
        ' are given) picks them in the field dialog, and the last enters the conditions. Callers
        ' rely on this layout for Skip(1) and steps(2).
        Dim steps As New List(Of (String, Action(Of Form)))
        steps.Add(("frmAdvancedFilter", Sub(dialog)
                                            Part(dialog, "txtFilterName").Text = name
                                            ' The field dialog opens on top of the filter dialog,
                                            ' so this step blocks until the next queued step
                                            ' closes it.
                                            If fields IsNot Nothing Then Part(dialog, "cmdSelectFields").PerformClick()
                                        End Sub))
        If fields IsNot Nothing Then
            steps.Add(("frmFieldListSelection", Sub(dialog)
                                                    Dim list As CheckedListBox = Part(dialog, "lstFields")
                                                    For i As Integer = 0 To list.Items.Count - 1
                                                        ' Each field is checked only if it is in the given
                                                        ' list, so any other field ends up unchecked.
                                                        list.SetItemChecked(i, fields.Contains(list.Items(i).ToString()))
                                                    Next
                                                    Part(dialog, "CmdOk").PerformClick()
                                                End Sub))
        End If
        ' This runs after the field dialog closes, or straight after the first step when no fields
        ' were given, because the filter dialog is then on top again.
        steps.Add(("frmAdvancedFilter", Sub(dialog)
                                            For Each condition In conditions
                                                Pick(Part(dialog, "cboField"), "[" & condition.Field & "]")
                                                Pick(Part(dialog, "cboOperator"), condition.Op)
                                                Part(dialog, "cboValue").Text = condition.Value
                                                ' The first condition goes in with cmdAdd while the
                                                ' list is empty, and each later one with cmdOR; for
                                                ' example, two conditions give Add and then OR.
                                                Part(dialog, If(Part(dialog, "lstConditions").Items.Count = 0, "cmdAdd", "cmdOR")).PerformClick()
                                            Next
                                            Part(dialog, "cmdOK").PerformClick()
                                        End Sub))
        Return steps.ToArray()
    End Function

    Private Shared Function FilterNames(ByVal window As Form) As IEnumerable(Of String)
        ' The list includes the "---No Filter---" entry.
        Return DirectCast(Part(window, "cboAdvancedFilters").Items, IEnumerable).Cast(Of Object)().Select(Function(i) i.ToString())
    End Function

    ' Each saved filter here has a numeric condition followed by another one.
    <Fact>
    Public Sub SavedFilterIsCreatedAppliedEditedAndDeleted()
        Click(Menu("WebSitesSettingsToolStripMenuItem"))
        Dim sites As Form = Report()
        ' Five fields are picked and one condition is set. Once saved, the filter is applied,
        ' leaving only Intranet with a timeout of 300.
        Click(Part(sites, "cmdCreateNewFilter"), FilterSteps("Long timeouts", {"Server name", "Web Site Name", "Site Index", "TCP Port", "Connection Timeout (seconds)"}, ("Connection Timeout (seconds)", ">", "200")))
        Assert.Equal({"Intranet|8080|300"}, Rows(sites, "Web Site Name", "TCP Port", "Connection Timeout (seconds)"))
        Assert.Equal("Filter: Long timeouts (Advanced Filter)", Part(sites, "mnuFilterStatus").Text)

        ' A second filter of the same name is refused; the dialog stays open until Cancel.
        Dim steps As List(Of (String, Action(Of Form))) = FilterSteps("Long timeouts", Nothing, ("Web Site Name", "=", "Intranet")).ToList()
        steps.Add(("frmAdvancedFilter", Sub(dialog) Part(dialog, "cmdCancel").PerformClick()))
        Click(Part(sites, "cmdCreateNewFilter"), steps.ToArray())
        Assert.Equal({"A saved filter called 'Long timeouts' already exists."}, messages)

        Part(sites, "cboAdvancedFilters").Text = "Long timeouts"
        ' Skip(1) drops the naming step. The edit dialog already lists the saved condition, so the
        ' new one goes in with cmdOR: timeout over 200, or the name Extranet.
        Click(Part(sites, "cmdEditFilter"), FilterSteps("Long timeouts", Nothing, ("Web Site Name", "=", "Extranet")).Skip(1).ToArray())
        Assert.Equal({"Intranet|8080", "Extranet|81"}, Rows(sites, "Web Site Name", "TCP Port"))
        ' Editing changed the saved filter in place and did not add another.
        Assert.Equal({"---No Filter---", "Long timeouts"}, FilterNames(sites))

        Part(sites, "cboAdvancedFilters").Text = "---No Filter---"
        Click(Part(sites, "cmdGoAdvancedfilter"))
        Assert.Equal(5, Rows(sites, "Server name").Count)
        Part(sites, "cboAdvancedFilters").Text = "Long timeouts"
        Click(Part(sites, "cmdGoAdvancedfilter"))
        Assert.Equal({"Intranet|8080", "Extranet|81"}, Rows(sites, "Web Site Name", "TCP Port"))
        ' The grid shows only the five fields the filter picked.
        Assert.Equal(5, DirectCast(Part(sites, "DataGrid"), DataGridView).Columns.Count)
        ' The report shows its applied filter again when its tab comes back.
        Tab(sites, "TopTab", "CGI")
        Tab(sites, "TopTab", "General")
        Assert.Equal({"Intranet|8080", "Extranet|81"}, Rows(sites, "Web Site Name", "TCP Port"))

        ' Deleting the filter also returns the grid to its full set of columns.
        Click(Part(sites, "cmdDeleteFilter"))
        Assert.Equal({"---No Filter---"}, FilterNames(sites))
        Assert.Equal(17, DirectCast(Part(sites, "DataGrid"), DataGridView).Columns.Count)

        Click(Menu("ApplicationPoolToolStripMenuItem"))
        Dim pools As Form = Report()
        ' The conditions are queue length over 1500 (ShopPool, 2000) or the name IntranetPool, so
        ' both of those rows remain.
        Click(Part(pools, "cmdCreateNewFilter"), FilterSteps("Long queues", {"Server name", "Application Pool Name", "Queue Length"}, ("Queue Length", ">", "1500"), ("Application Pool Name", "=", "IntranetPool")))
        Assert.Equal({"ShopPool|2000", "IntranetPool|1000"}, Rows(pools, "Application Pool Name", "Queue Length"))
    End Sub

    ' A saved filter whose first condition's value holds an upper-case AND opens its group like any other.
    <Fact>
    Public Sub SavedFilterWithAndInItsFirstValueIsApplied()
        Click(Menu("WebSitesSettingsToolStripMenuItem"))
        Dim sites As Form = Report()
        ' No site is named "R AND D", so the condition keeps all five rows, and four fields are
        ' picked.
        Click(Part(sites, "cmdCreateNewFilter"), FilterSteps("Not R and D", {"Server name", "Web Site Name", "Site Index", "TCP Port"}, ("Web Site Name", "<>", "R AND D")))
        Assert.Equal(5, Rows(sites, "Web Site Name").Count)
        Assert.Equal(4, DirectCast(Part(sites, "DataGrid"), DataGridView).Columns.Count)
        ' Clearing and then choosing the filter again makes the report apply it from its saved
        ' form rather than straight from the dialog.
        Part(sites, "cboAdvancedFilters").Text = "---No Filter---"
        Click(Part(sites, "cmdGoAdvancedfilter"))
        Part(sites, "cboAdvancedFilters").Text = "Not R and D"
        Click(Part(sites, "cmdGoAdvancedfilter"))
        Assert.Equal(4, DirectCast(Part(sites, "DataGrid"), DataGridView).Columns.Count)
        Assert.Equal("Filter: Not R and D (Advanced Filter)", Part(sites, "mnuFilterStatus").Text)
    End Sub

    ' A new filter refused for its name and then cancelled leaves the report as it was.
    <Fact>
    Public Sub RefusedAndCancelledFilterIsNotApplied()
        Click(Menu("WebSitesSettingsToolStripMenuItem"))
        Dim sites As Form = Report()
        Click(Part(sites, "cmdCreateNewFilter"), FilterSteps("Long timeouts", {"Server name", "Web Site Name", "Site Index", "TCP Port", "Connection Timeout (seconds)"}, ("Connection Timeout (seconds)", ">", "200")))
        ' The filter is cleared first, so the status kept below is that of an unfiltered report.
        Part(sites, "cboAdvancedFilters").Text = "---No Filter---"
        Click(Part(sites, "cmdGoAdvancedfilter"))
        Dim status As String = Part(sites, "mnuFilterStatus").Text
        Dim steps As List(Of (String, Action(Of Form))) = FilterSteps("Long timeouts", Nothing, ("Web Site Name", "=", "Intranet")).ToList()
        steps.Add(("frmAdvancedFilter", Sub(dialog) Part(dialog, "cmdCancel").PerformClick()))
        Click(Part(sites, "cmdCreateNewFilter"), steps.ToArray())
        Assert.Equal({"A saved filter called 'Long timeouts' already exists."}, messages)
        Assert.Equal(5, Rows(sites, "Server name").Count)
        ' The refused and cancelled dialog leaves the rows and the status unchanged.
        Assert.Equal(status, Part(sites, "mnuFilterStatus").Text)
    End Sub

    ' A site's report keeps its quick filter when its tab comes back, and is exported as shown.
    <Fact>
    Public Sub FilteredReportOfOneSiteIsExportedAsShown()
        Click(Menu("WebSitesSettingsToolStripMenuItem"))
        Dim sites As Form = Report()
        SelectNode(Part(sites, "websiteTree"), "WEB01|Default Web Site")
        ' This filter is set on the single site's level, chosen through the tree.
        QuickFilter(sites, "TCP Port", "=", "443")
        Tab(sites, "TopTab", "CGI")
        Tab(sites, "TopTab", "General")
        Assert.Equal({"443"}, Rows(sites, "TCP Port"))
        ' The exported file name is "Site" with the format's extension.
        main.ExportReport(False, dataFolder, "Site")
        Dim html As String = File.ReadAllText(Path.Combine(dataFolder, "Site.html"))
        Assert.Contains("<td>443</td>", html)
        ' The binding on port 80 was filtered out, so it is not in the export.
        Assert.DoesNotContain("<td>80</td>", html)
    End Sub

    <Fact>
    Public Sub FilterDialogRewritesTheReportsFilterTable()
        Click(Menu("WebSitesSettingsToolStripMenuItem"))
        Dim sites As Form = Report()
        ' The bottom tab left at its default is the one the stored conditions record, Anonymous
        ' Authentication.
        Tab(sites, "TopTab", "Authentication")
        ' Picks a field, types a value and clicks the given joining button.
        Dim condition As Action(Of Form, String, String, String) =
            Sub(dialog, field, value, button)
                Pick(Part(dialog, "FieldsCombo"), field)
                Part(dialog, "Values").Text = value
                Part(dialog, button).PerformClick()
            End Sub
        Click(Menu("FilterToolStripMenuItem"),
              ("Filter", Sub(dialog)
                             condition(dialog, "Web Site Name", "Default Web Site", "AndButton")
                             condition(dialog, "Enabled", "False", "OrButton")
                             Part(dialog, "OpenBrack").PerformClick()
                             ' The opening bracket has no closing one, so OK raises "Mismatching
                             ' Parentheses." and the dialog stays open for the second step.
                             Part(dialog, "OK_Button").PerformClick()
                         End Sub),
              ("Filter", Sub(dialog)
                             Part(dialog, "CloseBrack").PerformClick()
                             Part(dialog, "OK_Button").PerformClick()
                         End Sub))
        Assert.Equal({"Mismatching Parentheses."}, messages)
        Dim conditions As New List(Of String)
        ' The filter is read back from the global database in the data folder, in condition order.
        Using connection As New Jet.JetConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(dataFolder, "IISGlobalDatabase.mdb"))
            connection.Open()
            Dim command As Data.Common.DbCommand = connection.CreateCommand()
            command.CommandText = "SELECT [Top Tab],[Bottom Tab],[Filter Condition] FROM tblWebSiteFilter WHERE [Server Name] = 'WEB01' ORDER BY [Condition Order]"
            Using reader As Data.Common.DbDataReader = command.ExecuteReader()
                Do While reader.Read()
                    conditions.Add(reader.GetString(0) & "|" & reader.GetString(1) & "|" & reader.GetString(2))
                Loop
            End Using
        End Using
        ' The first condition is stored with no joining word, and the second as "OR  (...)" with
        ' the brackets around it.
        Assert.Equal({"Authentication|Anonymous Authentication|[Web Site Name] = 'Default Web Site'", "Authentication|Anonymous Authentication|OR  ([Enabled] = 'False')"}, conditions)
        ' These rows match either condition: Default Web Site by name and Intranet by Enabled =
        ' False.
        Assert.Equal({"Default Web Site|True", "Intranet|False"}, Rows(sites, "Web Site Name", "Enabled"))
        Assert.Equal("Filter: Applied", Part(sites, "mnuFilterStatus").Text)

        Click(Menu("FilterToolStripMenuItem"), ("Filter", Sub(dialog)
                                                              ' Reopening the dialog lists the stored condition
                                                              ' texts in the same order, and Cancel leaves them
                                                              ' unchanged.
                                                              Assert.Equal(conditions.Select(Function(c) c.Split("|"c)(2)), DirectCast(Part(dialog, "lstFilterlists").Items, IEnumerable).Cast(Of Object)().Select(Function(i) i.ToString()))
                                                              Part(dialog, "Cancel_Button").PerformClick()
                                                          End Sub))
    End Sub

    <Fact>
    Public Sub RefreshCollectsTheChangedConfigurationAgain()
        Dim config As String = Path.Combine(iisRoot, "WEB01", "applicationHost.config")
        Click(Menu("WebSitesSettingsToolStripMenuItem"))
        Dim sites As Form = Report()
        Tab(sites, "TopTab", "Directory Browsing")
        ' Directory browsing is off for all three sites at first.
        Assert.Equal({"False", "False", "False"}, Rows(sites, "Enabled"))
        ' Replace changes every disabled directoryBrowse element and moves Intranet's binding from
        ' 8080 to 9090.
        File.WriteAllText(config, File.ReadAllText(config).Replace("*:8080:intranet", "*:9090:intranet").Replace("<directoryBrowse enabled=""false""", "<directoryBrowse enabled=""true"""))
        Click(Part(sites, "RefreshIcon"))
        Assert.Equal({"True", "True", "True"}, Rows(sites, "Enabled"))
        Tab(sites, "TopTab", "General")
        ' The refresh on the other tab left this tab's data as collected before, so the old port
        ' still shows until this tab is refreshed itself.
        Assert.Contains("Intranet|8080", Rows(sites, "Web Site Name", "TCP Port"))
        Click(Part(sites, "RefreshIcon"))
        Assert.Contains("Intranet|9090", Rows(sites, "Web Site Name", "TCP Port"))

        Click(Menu("ApplicationPoolToolStripMenuItem"))
        Dim pools As Form = Report()
        ' Only ShopPool has a queue length of 2000, so only its value changes.
        File.WriteAllText(config, File.ReadAllText(config).Replace("queueLength=""2000""", "queueLength=""3000"""))
        Click(Part(pools, "RefreshIcon"))
        Assert.Contains("ShopPool|3000", Rows(pools, "Application Pool Name", "Queue Length"))
    End Sub

    ' A virtual directory's path is relative to its application: the settings of a directory of
    ' a nested application are those at "site/application/directory", when collected and when
    ' refreshed, and the row keeps the directory's path.
    <Fact>
    Public Sub DirectoryOfANestedApplicationTakesTheApplicationsSettings()
        Dim config As String = Path.Combine(iisRoot, "WEB01", "applicationHost.config")
        ' This inserts a media virtual directory right after the shop application's directory
        ' element, inside that nested application.
        File.WriteAllText(config, File.ReadAllText(config).Replace("physicalPath=""C:\inetpub\shop"" />", "physicalPath=""C:\inetpub\shop"" /><virtualDirectory path=""/media"" physicalPath=""C:\inetpub\media"" />"))
        Click(Menu("WebSitesSettingsToolStripMenuItem"))
        Dim sites As Form = Report()
        SelectNode(Part(sites, "websiteTree"), "WEB01|Default Web Site|Virtual Directories|media")
        Tab(sites, "TopTab", "Error Page")
        Tab(sites, "bottomTab", "General")
        Assert.Equal({"Default Web Site/media|media|Replace"}, Rows(sites, "Directory Path", "Directory Name", "Existing Response"))
        Click(Part(sites, "RefreshIcon"))
        Assert.Equal({"Default Web Site/media|media|Replace"}, Rows(sites, "Directory Path", "Directory Name", "Existing Response"))
    End Sub

    ' A click on a web site of the favourite groups dialog checks or unchecks it.
    Private Shared Sub CheckSite(ByVal dialog As Form, ByVal server As String, ByVal site As String)
        ' The server node is found by key and the site by its exact text.
        Dim tree As TreeView = Part(dialog, "tvwFavorites")
        tree.Nodes(server).Expand()
        Dim node As TreeNode = tree.Nodes(server).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = site)
        ' NodeMouseClick is raised as a single left click at (0,0) rather than setting the node's
        ' Checked.
        GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tree, {New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0)})
    End Sub

    Private Shared Function NewGroup(ByVal name As String) As (String, Action(Of Form))
        ' This step creates a group with the given name and a fixed description.
        Return ("frmCreateFavoriteGroup", Sub(dialog)
                                              Part(dialog, "txtGroupName").Text = name
                                              Part(dialog, "txtDescription").Text = "Live sites"
                                              Part(dialog, "OK_Button").PerformClick()
                                          End Sub)
    End Function

    Private Function Groups(ByVal sites As Form) As String()
        ' The top-level node texts carry a count or a note, such as "Production (3)".
        Return DirectCast(Part(sites, "tvwFavorites"), TreeView).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
    End Function

    <Fact>
    Public Sub FavouriteGroupsAreManagedAndReportedOn()
        Click(Menu("WebSitesSettingsToolStripMenuItem"))
        Dim sites As Form = Report()
        ' Clicking New opens the create dialog over the favourites dialog, and after its OK the
        ' third step runs back on frmFavorites.
        Click(Part(sites, "toolFavorites"),
              ("frmFavorites", Sub(dialog) Part(dialog, "toolNew").PerformClick()),
              NewGroup("Production"),
              ("frmFavorites", Sub(dialog)
                                   CheckSite(dialog, "WEB01", "Default Web Site")
                                   CheckSite(dialog, "WEB01", "Intranet")
                                   CheckSite(dialog, "WEB02", "Intranet")
                                   Part(dialog, "chkUseGroupName").Checked = True
                                   Part(dialog, "OK_Button").PerformClick()
                                   Part(dialog, "cmdClose").PerformClick()
                               End Sub))
        ' The three checked sites appear as the count in the group's name.
        Assert.Equal({"Production (3)"}, Groups(sites))
        SelectNode(Part(sites, "tvwFavorites"), "Production")
        ' Default Web Site's three bindings and the two Intranet sites give five rows.
        Assert.Equal({"WEB01|Default Web Site|80", "WEB01|Default Web Site|443", "WEB01|Default Web Site|", "WEB01|Intranet|8080", "WEB02|Intranet|8080"}, Rows(sites, "Server name", "Web Site Name", "TCP Port"))
        SelectNode(Part(sites, "tvwFavorites"), "Production|WEB02")
        Assert.Equal({"WEB02|Intranet|portal.example.local"}, Rows(sites, "Server name", "Web Site Name", "Host Header Name"))

        ' A name in use is refused; a group with no web site cannot be used for reports.
        Click(Part(sites, "toolView"),
              ("frmFavorites", Sub(dialog) Part(dialog, "toolNew").PerformClick()),
              NewGroup("Production"),
              NewGroup("Empty"),
              ("frmFavorites", Sub(dialog)
                                   Part(dialog, "chkUseGroupName").Checked = True
                                   Part(dialog, "OK_Button").PerformClick()
                                   Part(dialog, "cmdClose").PerformClick()
                               End Sub))
        Assert.Equal({"The favorite group 'Production' already exists. Enter a different name.", "No web site is selected in this group. Favorite group 'Empty' cannot be used for report generation."}, messages)
        ' OrderByDescending puts the group starting with "P" first, so the tree's own order is not
        ' asserted.
        Assert.Equal({"Production (3)", "Empty (No Web Sites)"}, Groups(sites).OrderByDescending(Function(g) g.StartsWith("P")))

        ' The node is selected directly to choose which group Edit opens.
        DirectCast(Part(sites, "tvwFavorites"), TreeView).SelectedNode = DirectCast(Part(sites, "tvwFavorites"), TreeView).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.StartsWith("Production"))
        Click(Part(sites, "toolEdit"), ("frmFavorites", Sub(dialog)
                                                            ' Clicking the site again unchecks WEB01's Intranet,
                                                            ' so the group drops from 3 sites to 2.
                                                            CheckSite(dialog, "WEB01", "Intranet")
                                                            Part(dialog, "OK_Button").PerformClick()
                                                            Part(dialog, "cmdClose").PerformClick()
                                                        End Sub))
        SelectNode(Part(sites, "tvwFavorites"), "Production (2)")
        ' Default Web Site keeps one row for each of its three bindings.
        Assert.Equal({"WEB01|Default Web Site", "WEB01|Default Web Site", "WEB01|Default Web Site", "WEB02|Intranet"}, Rows(sites, "Server name", "Web Site Name"))

        DirectCast(Part(sites, "tvwFavorites"), TreeView).SelectedNode = DirectCast(Part(sites, "tvwFavorites"), TreeView).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.StartsWith("Empty"))
        ' Any confirmation box is answered Yes by Click.
        Click(Part(sites, "toolDelete"))
        Assert.Equal({"Production (2)"}, Groups(sites))

        ' A saved filter of two ANDed conditions narrows the group's report, also when its tab comes back.
        SelectNode(Part(sites, "tvwFavorites"), "Production (2)")
        ' With fields given, index 2 is the conditions step. It is replaced by one that adds both
        ' conditions with cmdAdd, which ANDs them.
        Dim steps As (String, Action(Of Form))() = FilterSteps("Intranet on WEB02", {"Server name", "Web Site Name", "Site Index", "TCP Port"})
        steps(2) = ("frmAdvancedFilter", Sub(dialog)
                                             For Each condition In {("[Web Site Name]", "Intranet"), ("[Server name]", "WEB02")}
                                                 Pick(Part(dialog, "cboField"), condition.Item1)
                                                 Pick(Part(dialog, "cboOperator"), "=")
                                                 Part(dialog, "cboValue").Text = condition.Item2
                                                 Part(dialog, "cmdAdd").PerformClick()
                                             Next
                                             Part(dialog, "cmdOK").PerformClick()
                                         End Sub)
        Click(Part(sites, "cmdCreateNewFilter"), steps)
        Tab(sites, "TopTab", "CGI")
        Tab(sites, "TopTab", "General")
        ' Only WEB02's Intranet meets both conditions.
        Assert.Equal({"WEB02|Intranet|8080"}, Rows(sites, "Server name", "Web Site Name", "TCP Port"))
    End Sub

    ' A saved filter made on the DotNet Users tab of the virtual directories' Providers report is
    ' found, applied, and applied again when the tab comes back.
    <Fact>
    Public Sub SavedFilterOfVirtualDirectoriesDotNetUsersIsApplied()
        Click(Menu("DotNetSettingsToolStripMenuItem"))
        Dim dotNet As Form = Report()
        ' At the Virtual Directories node, the Providers area's DotNet Users section is where the
        ' filter is made.
        SelectNode(Part(dotNet, "websiteTree"), "WEB01|Default Web Site|Virtual Directories")
        Tab(dotNet, "TopTab", "Providers")
        Tab(dotNet, "bottomTab", "DotNet Users")
        Click(Part(dotNet, "cmdCreateNewFilter"), FilterSteps("Sql users", {"Server name", "Directory Path", "Directory Name", "Site Index", "Provider Name"}, ("Provider Name", "=", "AspNetSqlMembershipProvider")))
        ' No message box came up, so the filter was found and saved without complaint.
        Assert.Empty(messages)
        Assert.Equal("Filter: Sql users (Advanced Filter)", Part(dotNet, "mnuFilterStatus").Text)
        Tab(dotNet, "bottomTab", "DotNet Roles")
        Tab(dotNet, "bottomTab", "DotNet Users")
        Assert.Equal({"images|AspNetSqlMembershipProvider"}, Rows(dotNet, "Directory Name", "Provider Name"))
        ' The grid shows only the five fields the filter picked.
        Assert.Equal(5, DirectCast(Part(dotNet, "DataGrid"), DataGridView).Columns.Count)
    End Sub
End Class
