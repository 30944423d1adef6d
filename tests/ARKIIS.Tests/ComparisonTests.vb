Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.ARKIIS
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Xunit

''' <summary>
''' Comparison reports (Pelvera.ARKIIS frmComparisonReports, frmComparisonReportsData) of the
''' sample servers WEB01 and WEB02, started as the program starts them behind its licence check:
''' the main window's menu handler opens the wizard, whose steps are driven while it is up. The
''' servers are a copy of stubs/iis in the test's data folder, so a test may change one.
''' </summary>
Public Class ComparisonTests
    Implements IDisposable

    ''' <summary>
    ''' The mask covers static and instance, public and non-public members, so one value finds the
    ''' static Forms property, the menu handlers, Form's shown_raised field and the protected
    ''' TreeView event methods.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>
    ''' Field initializers run before the constructor body, so dataFolder and the paths built from
    ''' it exist before the constructor changes the current directory or copies the stubs.
    ''' </summary>
    Private ReadOnly dataFolder As String = NewDataFolder("compare")
    Private ReadOnly iisRoot As String = Path.Combine(dataFolder, "iis")
    Private ReadOnly writer As IErrorLogWriter
    Private ReadOnly main As MainForm
    ''' <summary>
    ''' Text of every message box the watcher answered, in the order they came; tests compare the
    ''' whole list, so both count and order of boxes matter.
    ''' </summary>
    Private ReadOnly messages As New List(Of String)
    ''' <summary>
    ''' Fill actions keyed by a window's Name, Text or type name. Each runs once and is removed, so
    ''' an empty dictionary means every expected window appeared.
    ''' </summary>
    Private ReadOnly dialogs As New Dictionary(Of String, Action(Of Form))
    ''' <summary>
    ''' Exceptions thrown by fill actions; they cannot escape the posted call, so Compare rethrows
    ''' the first once the menu handler has returned.
    ''' </summary>
    Private ReadOnly failures As New List(Of Exception)
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread from whatever message loop is running,
    ''' including a modal window's loop. This is how it reaches the wizard while the menu handler
    ''' waits.
    ''' </summary>
    Private ReadOnly watcher As New Timer With {.Interval = 100}
    ''' <summary>
    ''' Captured in an initializer, before the constructor makes dataFolder current, so Dispose can
    ''' restore it.
    ''' </summary>
    Private ReadOnly startFolder As String = Environment.CurrentDirectory
    ' The analyzer keeps the log file and data folder of its last comparison (this test's,
    ' deleted at the end).
    Private ReadOnly analyzerLog As FieldInfo = GetType(UI_Management.ARKAnalyzer).Assembly.GetType("UI_Management.ModFunction").GetField("_logFileName")
    ''' <summary>
    ''' Both values are read before any comparison runs and are put back in Dispose. Otherwise the
    ''' analyzer would keep pointing at this test's deleted folder.
    ''' </summary>
    Private ReadOnly lastLog As Object = analyzerLog.GetValue(Nothing)
    Private ReadOnly lastAnalyzerData As String = UI_Management.ModFunction.ApplicationUACPath

    Public Sub New()
        writer = ErrorLog.CreateErrorLogWriter(LogFileType.Debug)
        writer.ErrorLogPath = Path.Combine(dataFolder, "Log")
        EvalChecker.CheckEval(False, False)
        ' As the program's start does: the data folder is the current folder.
        Environment.CurrentDirectory = dataFolder
        Dim db As New DataBase
        ' Each database must be created, or construction fails before any test step runs.
        Assert.True(db.CheckandCreateDB(dataFolder, False))
        ' The baseline and compare folders under Comparison\<user name> each get their own
        ' database. The folder has to exist before CheckandCreateDB is called, here with its
        ' second argument True.
        For Each folder As String In {"Baseline Data", "Compare Data"}
            Directory.CreateDirectory(Path.Combine(dataFolder, "Comparison", Environment.UserName, folder))
            Assert.True(db.CheckandCreateDB(Path.Combine(dataFolder, "Comparison", Environment.UserName, folder), True))
        Next
        ' Both servers are registered in the main database before the wizard reads its server
        ' lists.
        db.AddServerToDB(New List(Of String) From {"WEB01", "WEB02"})
        ' CodeBase is a URI, so LocalPath turns it into a file path. The loop then climbs from the
        ' test assembly's folder to the first ancestor that holds stubs\iis. If there is none,
        ' Parent becomes Nothing and the loop throws.
        Dim checkout As New DirectoryInfo(Path.GetDirectoryName(New Uri(GetType(ComparisonTests).Assembly.CodeBase).LocalPath))
        Do Until Directory.Exists(Path.Combine(checkout.FullName, "stubs", "iis"))
            checkout = checkout.Parent
        Loop
        For Each source As String In Directory.GetFiles(Path.Combine(checkout.FullName, "stubs", "iis"), "*", SearchOption.AllDirectories)
            ' The +1 drops the separator after the stubs\iis prefix, so the relative path is kept.
            ' For example, ...\stubs\iis\WEB02\applicationHost.config becomes
            ' iisRoot\WEB02\applicationHost.config.
            Dim target As String = Path.Combine(iisRoot, source.Substring(Path.Combine(checkout.FullName, "stubs", "iis").Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            ' File.Copy without overwrite throws if a target already exists.
            File.Copy(source, target)
        Next
        ' The variable is process-wide, so Dispose clears it again.
        Environment.SetEnvironmentVariable("ARKIIS_IIS_ROOT", iisRoot)
        ' The program's main window (My.Forms.MainForm, which the comparison window takes as its
        ' MDI parent), shown without the licence check of its Shown event.
        Dim forms As Object = GetType(MainForm).Assembly.GetType("Pelvera.ARKIIS.My.MyProject").GetProperty("Forms", Flags).GetValue(Nothing)
        main = DirectCast(forms.GetType().GetProperty("MainForm").GetValue(forms), MainForm)
        ' Load is raised before Shown, so the flag is already set when Show would raise Shown.
        AddHandler main.Load, Sub() GetType(Form).GetField("shown_raised", Flags).SetValue(main, True)
        main.Show()
        ' Message boxes are answered with their first button and kept; the windows the steps
        ' open are filled in once they are up, outside this tick.
        AddHandler watcher.Tick, Sub()
                                     ' OpenForms is copied first, because clicking a message box
                                     ' button or closing a window changes the collection during
                                     ' the loop.
                                     For Each open As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                         ' Only message boxes carry a msgbox_text field. The
                                         ' leftmost button is their first, so ordering by Left
                                         ' picks it whatever the order of the Controls collection.
                                         Dim text As FieldInfo = open.GetType().GetField("msgbox_text", Flags)
                                         If text IsNot Nothing Then
                                             messages.Add(CStr(text.GetValue(open)))
                                             open.Controls.OfType(Of Button).OrderBy(Function(b) b.Left).First().PerformClick()
                                         ElseIf open.Visible AndAlso {open.Name, open.Text, open.GetType().Name}.Any(AddressOf dialogs.ContainsKey) Then
                                             Dim key As String = {open.Name, open.Text, open.GetType().Name}.First(AddressOf dialogs.ContainsKey)
                                             Dim fill As Action(Of Form) = dialogs(key)
                                             ' The entry is removed before the action is posted,
                                             ' so a later tick cannot post it a second time while
                                             ' it is still running.
                                             dialogs.Remove(key)
                                             ' Posting lets this tick return at once. The fill
                                             ' action, which may open further windows, then runs
                                             ' from the message loop while the timer keeps
                                             ' ticking.
                                             open.BeginInvoke(New Action(Sub()
                                                                             Try
                                                                                 fill(open)
                                                                             Catch ex As Exception
                                                                                 ' The window is closed so its modal loop ends and
                                                                                 ' the handler returns; Compare then rethrows this
                                                                                 ' exception.
                                                                                 failures.Add(ex)
                                                                                 open.Close()
                                                                             End Try
                                                                         End Sub))
                                         End If
                                     Next
                                 End Sub
        watcher.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer is disposed first so no tick touches windows that are being disposed.
        watcher.Dispose()
        main.Dispose()
        Environment.SetEnvironmentVariable("ARKIIS_IIS_ROOT", Nothing)
        ' The start folder is made current again before dataFolder is deleted, so the folder being
        ' removed is not the current one.
        Environment.CurrentDirectory = startFolder
        analyzerLog.SetValue(Nothing, lastLog)
        UI_Management.ModFunction.ApplicationUACPath = lastAnalyzerData
        ' The log writer is closed before the recursive delete, which also removes the Log folder
        ' it wrote into.
        ErrorLog.CloseErrorLogWriter(writer)
        File.Delete(InstallStateFile)
        Directory.Delete(dataFolder, True)
    End Sub

    Private Shared Function Control(Of T As Control)(ByVal form As Control, ByVal name As String) As T
        ' The search is recursive through child controls, and the first match is taken. With no
        ' match, index 0 throws; a control of another type fails the cast.
        Return DirectCast(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Walks the path one level at a time by exact text. For example, ("WEB01", "Default Web Site")
    ''' finds root WEB01, then that child. A missing level throws from First; an empty path returns
    ''' Nothing.
    ''' </summary>
    Private Shared Function Node(ByVal tree As TreeView, ByVal ParamArray path As String()) As TreeNode
        Dim found As TreeNode = Nothing
        Dim nodes As TreeNodeCollection = tree.Nodes
        For Each text As String In path
            found = nodes.Cast(Of TreeNode).First(Function(n) n.Text = text)
            nodes = found.Nodes
        Next
        Return found
    End Function

    ''' <summary>A click on a node, as the tree raises it.</summary>
    Private Shared Sub ClickNode(ByVal tree As TreeView, ByVal node As TreeNode)
        ' The node is selected first, so handlers that read SelectedNode see it. The protected
        ' OnNodeMouseClick then raises NodeMouseClick with a single left click at 0,0.
        tree.SelectedNode = node
        GetType(TreeView).GetMethod("OnNodeMouseClick", Flags).Invoke(tree, {New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0)})
    End Sub

    ''' <summary>
    ''' Runs the wizard that the main window's menu handler opens; steps gets it at step 1 and
    ''' ends with Finish. Returns the comparison window then shown.
    ''' </summary>
    Private Function Compare(ByVal handler As String, ByVal steps As Action(Of Form)) As Form
        ' The steps are registered before the handler runs, so the watcher fills the wizard once
        ' it is visible.
        dialogs("frmComparisonReports") = steps
        ' The handler gets main as sender. Invoke returns when the handler does, and the steps run
        ' from the watcher in the meantime.
        GetType(MainForm).GetMethod(handler, Flags).Invoke(main, {main, EventArgs.Empty})
        ' Lets messages posted during the run be handled before the results are read.
        Application.DoEvents()
        If failures.Count <> 0 Then Throw failures(0)
        ' Returns Nothing when no MDI child opened, and throws if there are several.
        Return main.MdiChildren.SingleOrDefault()
    End Function

    ''' <summary>Picks a server in the server list that the wizard's button opens.</summary>
    Private Sub Pick(ByVal wizard As Form, ByVal button As String, ByVal server As String)
        ' Registered before the button is clicked, so the watcher finds the entry once the server
        ' list is up. It selects the server by item value and confirms with OK.
        dialogs("ConnectServer") = Sub(list)
            Control(Of ListBox)(list, "lstServerList").SelectedItem = server
            Control(Of Button)(list, "OK_Button").PerformClick()
        End Sub
        Control(Of Button)(wizard, button).PerformClick()
    End Sub

    ''' <summary>Checks the report leaves named (under Web Sites Reports) and no other.</summary>
    Private Shared Sub ChooseReports(ByVal tree As TreeView, ByVal ParamArray reports As String()())
        ' Each group under the first root is clicked before any leaf, so the leaf clicks come
        ' after whatever the group clicks change.
        For Each group As TreeNode In tree.Nodes(0).Nodes
            ClickNode(tree, group)
        Next
        For Each report As String() In reports
            ' Report paths are relative to the root. {"Web Site Settings", "General"} becomes
            ' {root text, "Web Site Settings", "General"}.
            ClickNode(tree, Node(tree, {tree.Nodes(0).Text}.Concat(report).ToArray()))
        Next
    End Sub

    ''' <summary>The rows of the comparison grid, each cell's text, a "*" before those in red.</summary>
    Private Shared Function Rows(ByVal window As Form, ByVal showBy As String) As List(Of String)
        Dim combo As ComboBox = Control(Of ComboBox)(window, "toolComboPrimarykey")
        ' Picks the first item whose text starts with showBy. If none does, FindIndex gives -1,
        ' which clears the selection.
        combo.SelectedIndex = combo.Items.Cast(Of Object).ToList().FindIndex(Function(i) CStr(i).StartsWith(showBy))
        Dim grid As DataGridView = Control(Of DataGridView)(window, "comparisonGridviewer")
        ' Cells are joined with "|", and a red cell gets a leading "*". For example,
        ' "WEB02-Intranet|*Intranet|..." means the site name cell is red. Appending "" turns a
        ' Nothing value into an empty string.
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(
            Function(c) If(c.Style.ForeColor = Drawing.Color.Red, "*", "") & CStr(c.Value & "")))).ToList()
    End Function

    Private Shared Sub ShowReport(ByVal window As Form, ByVal ParamArray path As String())
        Dim tree As TreeView = Control(Of TreeView)(window, "tvwComparison")
        tree.SelectedNode = Node(tree, path)
        ' AfterSelect is raised through the protected method, marked ByMouse, after SelectedNode
        ' has been set.
        GetType(TreeView).GetMethod("OnAfterSelect", Flags).Invoke(tree, {New TreeViewEventArgs(tree.SelectedNode, TreeViewAction.ByMouse)})
    End Sub

    ''' <summary>
    ''' Web site comparison: WEB01's Default Web Site against WEB02's and its Intranet, of the
    ''' reports named (General and Compression when none are).
    ''' </summary>
    Private Function CompareWebSites(ByVal ParamArray reports As String()()) As Form
        Return Compare("ComparisonReportsToolStripMenuItem1_Click", Sub(wizard)
            Dim nextButton As Button = Control(Of Button)(wizard, "cmdNext")
            ' The first Next leaves the opening step for the baseline tree.
            nextButton.PerformClick()
            Dim baseline As TreeView = Control(Of TreeView)(wizard, "tvwBaseline")
            Dim compared As TreeView = Control(Of TreeView)(wizard, "tvwCompare")
            Node(baseline, "WEB01").Expand()
            Node(compared, "WEB02").Expand()
            ' The server node is expanded before its site is clicked, so the site node is shown.
            ClickNode(baseline, Node(baseline, "WEB01", "Default Web Site"))
            nextButton.PerformClick()
            ' Lets the messages queued by the step change be handled before the compare tree is
            ' used.
            Application.DoEvents()
            ClickNode(compared, Node(compared, "WEB02", "Default Web Site"))
            ClickNode(compared, Node(compared, "WEB02", "Intranet"))
            nextButton.PerformClick()
            ' With no reports passed, the ParamArray is empty, and General and Compression are
            ' chosen.
            ChooseReports(Control(Of TreeView)(wizard, "tvwReportSelection"), If(reports.Length = 0, {New String() {"Web Site Settings", "General"}, New String() {"Web Site Settings", "Compression"}}, reports))
            ' Two clicks: one leaves report selection and the last one is Finish.
            nextButton.PerformClick()
            nextButton.PerformClick()
        End Sub)
    End Function

    <Fact>
    Public Sub WebSitesComparedShowTheirDifferencesShownByAndRefreshed()
        Dim window As Form = CompareWebSites()

        ' Exactly one message box came up during the whole wizard run.
        Assert.Equal({"Select a web site to be compared."}, messages)
        Assert.Equal("WEB01-Default Web Site", Control(Of TextBox)(window, "lblBaselineHeaderText").Text)
        Dim general As List(Of String) = Rows(window, "Modified")
        Assert.Contains(general, Function(r) r.StartsWith("WEB02-Default Web Site|Default Web Site|*[http]*:8081:,[https]*:443:|"))
        Assert.Contains(general, Function(r) r.StartsWith("WEB02-Default Web Site|Default Web Site|*[http]*:80:,[https]*:443:,[net.tcp] 808:*|"))
        ' Intranet exists only on WEB02, so its site name cell is red as well as its binding.
        Assert.Contains(general, Function(r) r.StartsWith("WEB02-Intranet|*Intranet|*[http]*:8080:portal.example.local|"))
        Assert.Contains("WEB02-Intranet|Physical Path Credentials|Application User|Application User", Rows(window, "Vertical"))
        ' Nothing is listed under the Included view for these two sites.
        Assert.Empty(Rows(window, "Included"))

        ShowReport(window, "Web Sites Reports", "Web Site Settings", "Compression")
        Assert.Contains("*WEB02-Default Web Site|*Enable dynamic content compression|*False|*True", Rows(window, "Vertical"))

        ' WEB02's site moves to another port; Refresh collects both servers again.
        ShowReport(window, "Web Sites Reports", "Web Site Settings", "General")
        Dim config As String = Path.Combine(iisRoot, "WEB02", "applicationHost.config")
        ' Only WEB02's copy changes, from port 8081 to 8082, so the Modified row can only show
        ' 8082 if Refresh collected the servers again.
        File.WriteAllText(config, File.ReadAllText(config).Replace("*:8081:", "*:8082:"))
        Control(Of ToolStrip)(window, "toolComparisonReports").Items("tbrRefresh").PerformClick()
        Assert.Contains(Rows(window, "Modified"), Function(r) r.StartsWith("WEB02-Default Web Site|Default Web Site|*[http]*:8082:,[https]*:443:|"))
    End Sub

    ''' <summary>The first report chosen is shown first, also when it is a bottom tab and a top tab follows.</summary>
    <Fact>
    Public Sub FirstReportChosenIsShownFirst()
        ' ASP Behavior is chosen before CGI, so it must be the node selected when the window
        ' opens.
        Dim window As Form = CompareWebSites({"Web Site Settings", "ASP", "Behavior"}, {"Web Site Settings", "CGI"})

        ' FullPath joins node texts with the tree's default backslash separator.
        Assert.Equal("Web Sites Reports\Web Site Settings\ASP\Behavior", Control(Of TreeView)(window, "tvwComparison").SelectedNode.FullPath)
    End Sub

    ''' <summary>
    ''' Whole servers compared with the wizard's own choices (web sites and virtual directories,
    ''' every report): the summary lists every report at once, and Finish shows the comparison.
    ''' WEB02's Intranet is renamed first, so one web site is common and the run stays short.
    ''' </summary>
    <Fact>
    Public Sub WholeServersComparedWithTheWizardsDefaults()
        Dim config As String = Path.Combine(iisRoot, "WEB02", "applicationHost.config")
        File.WriteAllText(config, File.ReadAllText(config).Replace("<site name=""Intranet""", "<site name=""Portal"""))
        Dim summary As String = Nothing
        ' Only the Next that builds the summary is timed, not the whole wizard.
        Dim watch As New Diagnostics.Stopwatch()
        Dim window As Form = Compare("comparisonReports_Click", Sub(wizard)
            Dim nextButton As Button = Control(Of Button)(wizard, "cmdNext")
            Control(Of RadioButton)(wizard, "rdoWholeServer").Checked = True
            nextButton.PerformClick()
            Pick(wizard, "cmdBrowseForBaselineServer", "WEB01")
            Pick(wizard, "cmdBrowseForComparisonServer", "WEB02")
            nextButton.PerformClick()
            watch.Start()
            nextButton.PerformClick()
            watch.Stop()
            ' The summary is read while the wizard is still on that step, before the final Next.
            summary = Control(Of RichTextBox)(wizard, "rxtSummary").Text
            nextButton.PerformClick()
        End Sub)

        Assert.InRange(watch.ElapsedMilliseconds, 0, 60000)
        ' Splitting on carriage returns and trimming lets lines be matched whole.
        Dim lines As String() = summary.Split(CChar(vbCr)).Select(Function(l) l.Trim()).ToArray()
        Assert.Contains("Server to Server (web sites and virtual directories)", summary)
        ' After the rename, Default Web Site is the only site on both servers, so it appears on
        ' exactly one numbered line.
        Assert.Equal(1, lines.Count(Function(l) l.EndsWith(". Default Web Site")))
        Assert.Contains("43. Web Sites Reports-ASP.NET Settings-Session State", lines)
        Assert.Contains("42. Virtual Directories Reports-ASP.NET Settings-Session State", lines)
        Assert.Equal("Comparison Reports-Server to Server (web sites and virtual directories)", window.Text)
        Assert.Contains(Rows(window, "Modified"), Function(r) r.StartsWith("WEB02-Default Web Site|Default Web Site|*[http]*:8081:,[https]*:443:|"))
    End Sub

    <Fact>
    Public Sub ExcludedListsShowWhatOnlyOneServerHas()
        Dim config As String = Path.Combine(iisRoot, "WEB02", "applicationHost.config")
        ' WEB02 gets a /wiki virtual directory next to /docs, so it has one that WEB01 lacks.
        File.WriteAllText(config, File.ReadAllText(config).Replace("<virtualDirectory path=""/docs"" physicalPath=""D:\sites\docs"" />",
            "<virtualDirectory path=""/docs"" physicalPath=""D:\sites\docs"" /><virtualDirectory path=""/wiki"" physicalPath=""D:\sites\wiki"" />"))
        Dim excluded As TreeView = Nothing
        Compare("comparisonReports_Click", Sub(wizard)
            Control(Of RadioButton)(wizard, "rdoWholeServer").Checked = True
            Control(Of Button)(wizard, "cmdNext").PerformClick()
            Pick(wizard, "cmdBrowseForBaselineServer", "WEB01")
            ' Choosing WEB01 as both servers gives the "different server" message; WEB02 is then
            ' picked.
            Pick(wizard, "cmdBrowseForComparisonServer", "WEB01")
            Pick(wizard, "cmdBrowseForComparisonServer", "WEB02")
            dialogs("frmViewExcludedLists") = Sub(lists)
                ' The tree is kept and its nodes are expanded before the window closes, so the
                ' asserts can read it afterwards.
                excluded = Control(Of TreeView)(lists, "tvwExcludedLists")
                Node(excluded, "WEB01", "Intranet").Expand()
                Node(excluded, "WEB02", "Intranet").Expand()
                lists.Close()
            End Sub
            Control(Of Button)(wizard, "cmdExcludedFiles").PerformClick()
            ' Closing asks for confirmation, and the watcher answers it with the first button.
            Control(Of Button)(wizard, "cmdClose").PerformClick()
        End Sub)

        Assert.Equal({"Select a different server to compare.", "Are you sure you want to close the Comparison Reports wizard?"}, messages)
        ' Each child shows as its text and image key. "Done" marks what is on both servers and
        ' "Error" what only one has.
        Dim marks = Function(path As String()) Node(excluded, path).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text & " " & n.ImageKey)
        Assert.Equal({"Default Web Site Done", "Intranet Done", "Extranet Error"}, marks({"WEB01"}))
        Assert.Equal({"Default Web Site Done", "Intranet Done", "Reports Error"}, marks({"WEB02"}))
        Assert.Equal({"docs Done"}, marks({"WEB01", "Intranet"}))
        Assert.Equal({"docs Done", "wiki Error"}, marks({"WEB02", "Intranet"}))
    End Sub

    <Fact>
    Public Sub ComparisonIsExportedAsHtmlAndPreviewed()
        Dim window As Form = CompareWebSites()
        Dim tools As ToolStrip = Control(Of ToolStrip)(window, "toolComparisonReports")

        ' The export window is confirmed with OK as soon as it appears.
        dialogs("frmExportForComparison") = Sub(export) Control(Of Button)(export, "cmdOk").PerformClick()
        tools.Items("toolExport").PerformClick()
        ' Single fails unless exactly one General.htm exists anywhere under Export.
        Dim html As String = File.ReadAllText(Directory.GetFiles(Path.Combine(dataFolder, "Export"), "General.htm", SearchOption.AllDirectories).Single())
        Assert.Contains("Report exported successfully.", messages)
        Assert.Contains("<b>Report Name: </b>General", html)
        Assert.Contains("<font color=Red> <FONT-FAMILY:Tahoma;FONT-SIZE:11PT;FONT STYLE=Bold><b> [http]*:8081:,[https]*:443:</b>", html)

        tools.Items("toolPrintpreview").PerformClick()
        ' The preview window is open after the click; Single fails if there is none, or more than
        ' one.
        Dim preview As Form = Application.OpenForms.OfType(Of frmPreviewforComparison).Single()
        Try
            Assert.Contains("[http]*:8081:,[https]*:443:", File.ReadAllText(Directory.GetFiles(Path.Combine(dataFolder, "Comparison", "Preview"), "Preview_Comparison.htm", SearchOption.AllDirectories).Single()))
            Assert.Contains("| WEB02-Default Web Site | Default Web Site | [http]*:8081:,[https]*:443: |", Control(Of Control)(preview, "previewBrowser").Text)
            ' This machine has no printer: Page Setup, Print Layout and Print use the printer stand-in,
            ' which gets the pages as Mono prints them, landscape as chosen in Page Setup.
            Environment.SetEnvironmentVariable("ARKIIS_PRINTER_ROOT", Path.Combine(dataFolder, "printers"))
            Dim toolbar As ToolStrip = Control(Of ToolStrip)(preview, "ToolStrip1")
            ' Page Setup is switched to landscape. The printed output checked below must reflect
            ' this.
            dialogs("Page Setup") = Sub(setup)
                                        Control(Of RadioButton)(setup, "radio_landscape").Checked = True
                                        Control(Of Button)(setup, "button_ok").PerformClick()
                                    End Sub
            toolbar.Items("PageSetup").PerformClick()
            ' Print Layout is only opened and closed, so its entry proves the window appeared.
            dialogs("PrintPreviewDialog") = Sub(layout) layout.Close()
            toolbar.Items("Properties").PerformClick()
            dialogs("Print") = Sub(print) print.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
            toolbar.Items("PrintToolStripButton").PerformClick()
            ' Empty means every window registered above appeared and was filled.
            Assert.Empty(dialogs)
            Assert.DoesNotContain("No printers are installed.", messages)
            Dim printed As String = File.ReadAllText(Directory.GetFiles(Path.Combine(dataFolder, "printers", Printer.Cups.PrinterName), "*.ps").Single())
            ' The media line gives width before height in points, 792 by 612, so the wider side
            ' comes first, as landscape.
            Assert.Contains("%%DocumentMedia: 279x216mm 792 612", printed)
        Finally
            ' Runs even when an assert fails, so the printer variable and leftover windows do not
            ' carry into other tests.
            Environment.SetEnvironmentVariable("ARKIIS_PRINTER_ROOT", Nothing)
            ' With the preview, the print status windows that Mono leaves hidden.
            For Each open As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot main AndAlso f.Owner Is Nothing AndAlso Not f.IsMdiChild).ToArray()
                open.Close()
            Next
        End Try
    End Sub

End Class
