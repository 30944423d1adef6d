Imports System.IO
Imports Pelvera.Office.Application.Logging
Imports Xunit

' The analyzer keeps its settings, history and results beside its own assembly, so these tests
' work in the test output folder and start by clearing what an earlier test left there.
Public Class AnalyzerTests
    Implements IDisposable

    ''' <summary>
    ''' The analyzer is pointed at this folder as its data folder, so Prepare clears its settings,
    ''' history and Results here, and the history and results assertions read from here.
    ''' </summary>
    Private Shared ReadOnly AppFolder As String = My.Application.Info.DirectoryPath
    ''' <summary>The window a direct comparison shows the analyzer window in, closed after each test.</summary>
    Private ReadOnly host As New Form With {.IsMdiContainer = True}

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit makes a new instance of this class for each test, so each test gets a fresh MDI
        ' host, and disposing it also disposes the analyzer windows opened inside it.
        host.Dispose()
    End Sub

    ''' <summary>Two report folders, the WebSites report registered for the product.</summary>
    Private Shared Function Prepare(ByVal product As String) As String
        ' File.Delete does not throw for a missing file, so the first test in a clean output
        ' folder passes through here unharmed.
        For Each name In {"ComparisonSettings.xml", "applicationsettings.xml", "ComparedFilesList.xml"}
            File.Delete(Path.Combine(AppFolder, name))
        Next
        ' Results is removed with its contents so that the file counts checked later (one result
        ' file, or 50 of 60 runs) start from zero.
        If Directory.Exists(Path.Combine(AppFolder, "Results")) Then Directory.Delete(Path.Combine(AppFolder, "Results"), True)
        ' The "N" format gives the GUID as 32 hex digits without hyphens, so each call gets its
        ' own report folder. This class never deletes it.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "arkiis-analyzer-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "Reference"))
        Directory.CreateDirectory(Path.Combine(folder, "Compared"))
        ' Each report is a title line, a header line, then records. Keyed on Site Name, these two
        ' files give one added record (Blog), one deleted record (Shop) and one modified record
        ' (Intranet, Port 8080 to 8081), while Default Web Site is unchanged.
        File.WriteAllLines(Path.Combine(folder, "Reference", "WebSites.csv"), {"Web Sites,WEB01,12/14/2026", "Site Name,Port,Physical Path",
            "Default Web Site,80,C:\inetpub\wwwroot", "Intranet,8080,C:\sites\intranet", "Shop,443,C:\sites\shop"})
        File.WriteAllLines(Path.Combine(folder, "Compared", "WebSites.csv"), {"Web Sites,WEB02,12/14/2026", "Site Name,Port,Physical Path",
            "Default Web Site,80,C:\inetpub\wwwroot", "Intranet,8081,C:\sites\intranet", "Blog,80,C:\sites\blog"})
        ' The log goes into the temporary folder, and the next lines read the resulting file name
        ' from the active writer.
        ErrorLog.CreateErrorLogWriter(LogFileType.Normal).ErrorLogPath = Path.Combine(folder, "Log")
        ' The analyzer's data folder and log file are process-wide, and another test's comparison
        ' (ComparisonTests) leaves its own, deleted, data folder there.
        UI_Management.ModFunction.ApplicationUACPath = AppFolder
        ' The analyzer's own log file name is copied from the writer configured just above, so
        ' both write to the same place.
        UI_Management.ModFunction._logFileName = ErrorLog.ActiveErrorLogWriter.ErrorLogFile
        ' This analyzer has no host window. It only writes the settings that later analyzers in
        ' the test read back from AppFolder.
        Dim analyzer As New UI_Management.ARKAnalyzer(Nothing)
        analyzer.InitializeComparisonSettingsFile(AppFolder)
        ' WebSites is registered with Site Name as its only key column under the product passed
        ' in. The product decides whether the comparison counts as custom in the export tests.
        analyzer.SetReportInfo(1, "WebSites", New List(Of String) From {"Site Name"}, AppFolder, product, "Web Server", "Web Sites")
        Return folder
    End Function

    ''' <summary>
    ''' The first two cells of each grid row are skipped. The assertions that use this expect the
    ''' remaining cells to be the report's own columns, joined as Site Name|Port|Physical Path.
    ''' </summary>
    Private Shared Function Rows(ByVal grid As DataGridView) As String()
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Skip(2).Select(Function(c) Convert.ToString(c.Value)))).ToArray()
    End Function

    ''' <summary>Compares the folders as StartDirectcomparision does and selects the report.</summary>
    Private Function CompareDirectly(ByVal folder As String, ByVal product As String) As UI_Management.AnalyzerWindowfrm
        ' The host is shown before the comparison runs, and the comparison then places its window
        ' as an MDI child. Single below throws unless exactly one such child exists.
        host.Show()
        Dim analyzer As New UI_Management.ARKAnalyzer(host)
        analyzer.StartDirectcomparision(host, New List(Of String) From {"WebSites"}, Path.Combine(folder, "Reference"),
            New List(Of String) From {Path.Combine(folder, "Compared")}, product)
        Dim window = DirectCast(host.MdiChildren.Single(), UI_Management.AnalyzerWindowfrm)
        ' This selects the first report node, three levels down. Selecting it fills dgReportData,
        ' and DoEvents processes pending messages so the grid is filled before the caller reads
        ' it.
        window.tvwreports.SelectedNode = window.tvwreports.Nodes(0).Nodes(0).Nodes(0)
        Application.DoEvents()
        Return window
    End Function

    ''' <summary>
    ''' Clicks Export, answers each export dialog with the export folder (the custom one after
    ''' fill), and closes the message that tells of the export.
    ''' </summary>
    Private Shared Sub ExportAnswering(ByVal window As UI_Management.AnalyzerWindowfrm, ByVal export As String, ByVal fill As Action(Of UI_Management.CustomView))
        ' Export.PerformClick blocks in modal dialogs. A Windows Forms timer still ticks on the UI
        ' thread inside a modal loop, so polling every 200 ms lets this handler answer each dialog
        ' as it appears.
        Dim answer As New Timer With {.Interval = 200}
        AddHandler answer.Tick, Sub()
                                    ' The list is copied first because clicking OK or closing a
                                    ' form while looping would change Application.OpenForms during
                                    ' the enumeration.
                                    For Each open As Form In Application.OpenForms.OfType(Of Form)().ToList()
                                        Dim view = TryCast(open, UI_Management.CustomView)
                                        If view IsNot Nothing AndAlso view.Visible Then
                                            view.txtexportpath.Text = export
                                            fill(view)
                                            view.cmdOk.PerformClick()
                                        ElseIf open.GetType().Name = "ExportDialog" AndAlso open.Visible Then
                                            open.Controls.OfType(Of TextBox)().First().Text = export
                                            open.AcceptButton.PerformClick()
                                        ElseIf open.GetType().Name = "MessageBoxForm" Then
                                            open.Close()
                                        End If
                                    Next
                                End Sub
        answer.Start()
        ' The timer is disposed in Finally even when the export throws, so it cannot go on
        ' answering dialogs opened by a later test.
        Try
            window.Export.PerformClick()
        Finally
            answer.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub CompareReportsOnlyReturnsTheAddedDeletedAndModifiedRecords()
        Dim folder As String = Prepare("CUSTOM")
        Dim result As DataSet = Nothing
        ' The result comes back through the ByRef DataSet. The report name, the two file paths and
        ' the log file name are all given directly rather than through a window.
        Call New UI_Management.ARKAnalyzer(Nothing).CompareReportsOnly("WebSites", Path.Combine(folder, "Reference", "WebSites.csv"),
            Path.Combine(folder, "Compared", "WebSites.csv"), "CUSTOM", "Server", True, False, False, result, ErrorLog.ActiveErrorLogWriter.ErrorLogFile, AppFolder)

        ' Blog appears only in the compared file and Shop only in the reference file, so each is
        ' the single row of its table.
        Assert.Equal("Blog", result.Tables("Added").Rows.Cast(Of DataRow)().Single()("Site Name"))
        Assert.Equal("Shop", result.Tables("Deleted").Rows.Cast(Of DataRow)().Single()("Site Name"))
        ' Modified holds both states of the Intranet record. The ports are sorted because the test
        ' does not rely on the order of the rows.
        Assert.Equal({"8080", "8081"}, result.Tables("Modified").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Port"))).OrderBy(Function(p) p))
        ' ModifiedVertical lists each changed field as a row of field name, reference value and
        ' compared value. Here that is Port, 8080, 8081.
        Assert.Contains(result.Tables("ModifiedVertical").Rows.Cast(Of DataRow)(), Function(r) r.ItemArray.SequenceEqual({"Port", "8080", "8081"}))
    End Sub

    <Fact>
    Public Sub ASecondCallWithoutAReportReturnsNoEarlierResult()
        Dim folder As String = Prepare("CUSTOM")
        Dim analyzer As New UI_Management.ARKAnalyzer(Nothing)
        Dim first As DataSet = Nothing
        analyzer.CompareReportsOnly("WebSites", Path.Combine(folder, "Reference", "WebSites.csv"),
            Path.Combine(folder, "Compared", "WebSites.csv"), "CUSTOM", "Server", True, False, False, first, ErrorLog.ActiveErrorLogWriter.ErrorLogFile, AppFolder)
        Assert.NotNull(first)

        Dim second As DataSet = Nothing
        ' With no report name and no paths, the ByRef result must stay Nothing. It must not hand
        ' back the DataSet the same analyzer built in the first call.
        analyzer.CompareReportsOnly(Nothing, Nothing, Nothing, "CUSTOM", "Server", True, False, False, second, ErrorLog.ActiveErrorLogWriter.ErrorLogFile, AppFolder)

        Assert.Null(second)
    End Sub

    <Fact>
    Public Sub AComparedKeyListedTwiceKeepsBothComparedValues()
        Dim folder As String = Prepare("CUSTOM")
        ' Intranet now appears twice in the compared file, with ports 8081 and 8082, but only once
        ' in the reference file.
        File.WriteAllLines(Path.Combine(folder, "Compared", "WebSites.csv"), {"Web Sites,WEB02,12/14/2026", "Site Name,Port,Physical Path",
            "Default Web Site,80,C:\inetpub\wwwroot", "Intranet,8081,C:\sites\intranet", "Intranet,8082,C:\sites\intranet", "Blog,80,C:\sites\blog"})
        Dim result As DataSet = Nothing
        Call New UI_Management.ARKAnalyzer(Nothing).CompareReportsOnly("WebSites", Path.Combine(folder, "Reference", "WebSites.csv"),
            Path.Combine(folder, "Compared", "WebSites.csv"), "CUSTOM", "Server", True, False, False, result, ErrorLog.ActiveErrorLogWriter.ErrorLogFile, AppFolder)

        Dim vertical = result.Tables("ModifiedVertical").Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Convert.ToString(v))))
        Assert.Contains("Port|8080|8081", vertical)
        ' The first compared Intranet is paired with the reference record (8080 to 8081). The
        ' second has no reference partner, so its reference cell is empty, giving Port||8082.
        Assert.Contains("Port||8082", vertical)
    End Sub

    ''' <summary>Each modified record is set beside its own earlier state, also when its key is not the first field.</summary>
    <Fact>
    Public Sub ModifiedRecordsArePairedByTheirKey()
        Dim folder As String = Prepare("CUSTOM")
        ' Here the key, Site Name, is the second column. Pairing by key matches C:\a with C:\y and
        ' C:\z with C:\b. Pairing on the sorted first field would instead put C:\a beside C:\b.
        File.WriteAllLines(Path.Combine(folder, "Reference", "WebSites.csv"), {"Web Sites,WEB01,12/14/2026", "Physical Path,Site Name", "C:\a,Alpha", "C:\z,Beta"})
        File.WriteAllLines(Path.Combine(folder, "Compared", "WebSites.csv"), {"Web Sites,WEB02,12/14/2026", "Physical Path,Site Name", "C:\y,Alpha", "C:\b,Beta"})
        Dim result As DataSet = Nothing
        Call New UI_Management.ARKAnalyzer(Nothing).CompareReportsOnly("WebSites", Path.Combine(folder, "Reference", "WebSites.csv"),
            Path.Combine(folder, "Compared", "WebSites.csv"), "CUSTOM", "Server", True, False, False, result, ErrorLog.ActiveErrorLogWriter.ErrorLogFile, AppFolder)

        Dim vertical = result.Tables("ModifiedVertical").Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Convert.ToString(v))))
        ' The rows are sorted before comparing, so only the pairs count, not the order in which
        ' the table lists them.
        Assert.Equal({"Physical Path|C:\a|C:\y", "Physical Path|C:\z|C:\b", "Site Name|Alpha|Alpha", "Site Name|Beta|Beta"}, vertical.OrderBy(Function(v) v))
    End Sub

    <Fact>
    Public Sub DirectComparisonShowsTheModifiedValuesInTheAnalyzerWindowAndKeepsTheResult()
        Dim folder As String = Prepare("CUSTOM")
        Dim window = CompareDirectly(folder, "CUSTOM")

        ' Unlike Rows, this joins every cell. The grid of the selected report is expected to hold
        ' the vertical field, old value, new value row for Port.
        Assert.Contains("Port|8080|8081", window.dgReportData.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value)))))
        ' A direct comparison is expected to store exactly one result file in the Results folder
        ' that Prepare emptied.
        Assert.Single(Directory.GetFiles(Path.Combine(AppFolder, "Results")))
    End Sub

    <Fact>
    Public Sub AnalyzerWindowShowsEachKindOfChangeOnItsTab()
        ' A product other than CUSTOM is used so that the window is built for a registered product
        ' rather than a custom comparison.
        Dim window = CompareDirectly(Prepare("ARKIIS"), "ARKIIS")
        window.ShowAllToolStripMenuItem.PerformClick()

        ' The tab order matters: index 0 shows added records, index 1 deleted records and index 2
        ' modified records, as the selections below rely on.
        Assert.Equal({"Added Records", "Deleted Records", "Modified Records", "Summary", "All Changes"}, window.tabFilters.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text))
        Assert.Equal({"Blog|80|C:\sites\blog"}, Rows(window.dgReportData))
        window.tabFilters.SelectedIndex = 1
        Assert.Equal({"Shop|443|C:\sites\shop"}, Rows(window.dgReportData))
        window.tabFilters.SelectedIndex = 2
        ' The Modified tab shows both states of the changed record, the reference row with 8080
        ' followed by the compared row with 8081.
        Assert.Equal({"Intranet|8080|C:\sites\intranet", "Intranet|8081|C:\sites\intranet"}, Rows(window.dgReportData))
    End Sub

    ''' <summary>
    ''' Export of a custom comparison writes its HTML file under the name given in the export
    ''' dialog.
    ''' </summary>
    <Fact>
    Public Sub CustomComparisonIsExportedUnderTheNameGivenInTheDialog()
        Dim folder As String = Prepare("CUSTOM")
        Dim window = CompareDirectly(folder, "CUSTOM")
        Dim export As String = Path.Combine(folder, "Export")
        Directory.CreateDirectory(export)
        ' The custom dialog gets the folder from ExportAnswering. This step names the file and
        ' turns off the time-stamped sub-folder, so the file lands directly in the export folder.
        ExportAnswering(window, export, Sub(view)
                                            view.txtfilename.Text = "Sites"
                                            view.chkTimestampedexport.Checked = False
                                        End Sub)

        ' Only the named HTML file may be in the folder. No time-stamped sub-folder, because
        ' GetFiles would not list one anyway, and no second file.
        Assert.Equal({"Sites.html"}, Directory.GetFiles(export).Select(Function(f) Path.GetFileName(f)))
        Assert.Contains("<b>Report Name:&nbsp</b>WebSites", File.ReadAllText(Path.Combine(export, "Sites.html")))
    End Sub

    ''' <summary>
    ''' Export of a comparison that is not custom asks in the report's own export dialog alone,
    ''' and leaves in the folder given there only the file it wrote.
    ''' </summary>
    <Fact>
    Public Sub ExportOfAComparisonThatIsNotCustomWritesOnlyWhatItsDialogNames()
        Dim folder As String = Prepare("ARKIIS")
        Dim window = CompareDirectly(folder, "ARKIIS")
        Dim export As String = Path.Combine(folder, "Export")
        Directory.CreateDirectory(export)
        ' The step is empty because no custom dialog is expected. If one did appear, it would
        ' still receive the folder and be confirmed.
        ExportAnswering(window, export, Sub(view)
                                        End Sub)

        ' GetFileSystemEntries also lists directories, so a time-stamped sub-folder or any extra
        ' file would fail this check.
        Assert.Equal({"WebSites.html"}, Directory.GetFileSystemEntries(export).Select(Function(f) Path.GetFileName(f)))
    End Sub

    ''' <summary>
    ''' Back from the summary to the options turns Finish off until Next has checked the options
    ''' again.
    ''' </summary>
    <Fact>
    Public Sub BackFromTheSummaryTurnsFinishOffUntilNextChecksTheOptions()
        Dim folder As String = Prepare("ARKIIS")
        ' The product is set before the wizard is built, so the wizard reads it when it is
        ' constructed.
        UI_Management.ModFunction.Product = "ARKIIS"
        Dim wizard As New UI_Management.CompareWizard
        wizard.Show()
        Try
            ' Checking the first leaf report is what the first Next needs in order to move on.
            wizard.ReportTreeview.Nodes(0).Nodes(0).Nodes(0).Checked = True
            wizard.NextButton.PerformClick()
            ' The reference folder is added straight to the wizard's storage info, where choosing
            ' it in the page's dialog would otherwise put it.
            wizard.objReportStorageInfo.ReferenceFolder.Add(Path.Combine(folder, "Reference"))
            wizard.NextButton.PerformClick()
            wizard.TargetFileListView.Items.Add("Compared").SubItems.Add(folder)
            wizard.NextButton.PerformClick()
            ' Four Next clicks in all bring the wizard to the summary, where Finish becomes
            ' available.
            wizard.NextButton.PerformClick()
            Assert.True(wizard.FinishButton.Enabled)

            wizard.BackButton.PerformClick()
            Assert.False(wizard.FinishButton.Enabled)
            wizard.NextButton.PerformClick()
            Assert.True(wizard.FinishButton.Enabled)
        Finally
            wizard.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ClearingTheHistoryKeepsTheLast50RunsAndTheirResults()
        ' Prepare's folder is not needed here. The call is made only to clear AppFolder and write
        ' the settings.
        Prepare("ARKIIS")
        Dim results As String = Path.Combine(AppFolder, "Results")
        Directory.CreateDirectory(results)
        Dim list As New DataTable("List")
        For Each column In {"Report_Name", "Reference_Folder", "Reference_Report_Date", "Compared_Folder", "Compared_Report_Date", "Compared_Results", "Compared_Results_Generated_On"}
            list.Columns.Add(column)
        Next
        For run As Integer = 1 To 60
            File.WriteAllText(Path.Combine(results, "run" & run & ".csv"), "")
            ' Each history row points at its own result file under AppFolder\Results, so keeping a
            ' row and keeping its file can be checked separately.
            list.Rows.Add("WebSites.csv", "r", "12/14/2026", "c", "12/14/2026", AppFolder & "\Results\run" & run & ".csv", "12/14/2026")
        Next
        Dim history As New DataSet("ComparedFilesList")
        history.Tables.Add(list)
        history.WriteXml(Path.Combine(AppFolder, "ComparedFilesList.xml"))

        ' With 60 runs, the oldest ten (run1 to run10) and their files are expected to go. That
        ' leaves runs 11 to 60 in the original order, so run11 is first.
        UI_Management.ModFunction.Copyselecteditems()

        Dim kept As New DataSet
        kept.ReadXml(Path.Combine(AppFolder, "ComparedFilesList.xml"))
        Assert.Equal(50, kept.Tables(0).Rows.Count)
        Assert.EndsWith("run11.csv", CStr(kept.Tables(0).Rows(0)("Compared_Results")))
        ' Both sides are sorted as strings because the order in which Directory.GetFiles returns
        ' names is not defined.
        Assert.Equal(Enumerable.Range(11, 50).Select(Function(run) "run" & run & ".csv").OrderBy(Function(n) n),
                     Directory.GetFiles(results).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub BrowserDialogListsTheNetworkServersAndTheirShares()
        Dim browser As New ARK_Analyzer_Library.BrowserDialog()
        browser.Show()
        Application.DoEvents()
        Try
            Dim tree As TreeView = browser.FolderTreeView
            ' Single fails unless the first root holds exactly one node titled Entire Network.
            Dim network As TreeNode = tree.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Entire Network")
            tree.SelectedNode = network
            ' Each selection is followed by DoEvents so that the handlers that fill in child nodes
            ' run before the tree is read.
            Application.DoEvents()
            network.Expand()
            tree.SelectedNode = network.Nodes(0)
            Application.DoEvents()
            Assert.Equal({"WEB01", "WEB02"}, network.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Dim server As TreeNode = network.Nodes(0).Nodes(0)
            network.Nodes(0).Expand()
            tree.SelectedNode = server
            Application.DoEvents()
            Assert.Equal({"C$", "D$"}, server.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            ' Each share node keeps its UNC path, built as \\server\share, in its Tag.
            Assert.Equal("\\WEB01\C$", server.Nodes(0).Tag)
        Finally
            browser.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RemovetableDropsTheCustomReportsAndTheResultFiles()
        ' A separate data folder keeps Removetable from deleting the settings and history in
        ' AppFolder that other tests set up.
        Dim data As String = Path.Combine(Path.GetTempPath(), "arkiis-data-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(data, "Results"))
        Prepare("ARKIIS")
        Dim analyzer As New UI_Management.ARKAnalyzer(Nothing)
        analyzer.InitializeComparisonSettingsFile(data)
        analyzer.SetReportInfo(1, "WebSites", New List(Of String) From {"Site Name"}, data, "ARKIIS")
        ' This registration has no product argument. The assertions below expect it to be the one
        ' kept in the CUSTOM table, which Removetable drops while leaving the named product's
        ' table.
        analyzer.SetReportInfo(1, "MyReport", New List(Of String) From {"Name"}, data)
        File.WriteAllText(Path.Combine(data, "ComparedFilesList.xml"), "<ComparedFilesList />")
        File.WriteAllText(Path.Combine(data, "Results", "run1.csv"), "")

        ' The assertions require that both settings files lose their CUSTOM table, that the
        ' history file is deleted and that the Results folder is emptied.
        analyzer.Removetable(data)

        For Each settings In {"ComparisonSettings.xml", "applicationsettings.xml"}
            Dim tables As New DataSet
            tables.ReadXml(Path.Combine(data, settings))
            Assert.False(tables.Tables.Contains("CUSTOM"))
            Assert.True(tables.Tables.Contains("ARKIIS"))
        Next
        Assert.False(File.Exists(Path.Combine(data, "ComparedFilesList.xml")))
        Assert.Empty(Directory.GetFiles(Path.Combine(data, "Results")))
    End Sub

    ''' <summary>
    ''' History on a host's strip, before any comparison of a new start, lists the run of an
    ''' earlier start, and its Show Output reopens that run in the analyzer window. The history's
    ''' empty first row is told by its date as an en-US Windows writes it ("12:00:00 AM").
    ''' </summary>
    <Fact>
    Public Sub HistoryOfANewStartListsTheEarlierRunsAndReopensThem()
        ' The thread culture is saved so Finally can restore it, because the culture is forced to
        ' en-US below.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim host As New Form
        ' A message box instead of the reopened run is closed, so that the test fails.
        Dim closer As New Timer With {.Interval = 500}
        AddHandler closer.Tick, Sub() Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")?.Close()
        closer.Start()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            ' Closing the MDI parent closes the window of the earlier run. After this, only its
            ' history entry and result file remain.
            CompareDirectly(Prepare("CUSTOM"), "CUSTOM").MdiParent.Close()
            ' A new start: no comparison has set the log file or the product yet.
            UI_Management.ModFunction._logFileName = String.Empty
            UI_Management.ModFunction.Product = Nothing
            Dim analyzer As New UI_Management.ARKAnalyzer(host)
            host.Controls.Add(analyzer.analyzerStrip)
            host.Show()
            ' Exactly one strip item may be titled History. Clicking it opens the HistoryWindow
            ' read next.
            analyzer.analyzerStrip.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "History").PerformClick()
            Dim history As DataGridView = Application.OpenForms.OfType(Of UI_Management.HistoryWindow)().Single().dgHistory
            Assert.Equal(1, history.Rows.Count)
            ' OnCellContentClick is protected, so it is called through reflection. It raises
            ' CellContentClick as a click on the Output_Link cell of row 0 would.
            GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(history,
                {New DataGridViewCellEventArgs(history.Columns("Output_Link").Index, 0)})
            ' The reopened window has no MDI parent, which tells it apart from any analyzer window
            ' still inside a host.
            Assert.Equal({"Blog|80|C:\sites\blog"}, Rows(Application.OpenForms.OfType(Of UI_Management.AnalyzerWindowfrm)().Single(Function(w) w.MdiParent Is Nothing).dgReportData))
        Finally
            closer.Dispose()
            ' AndAlso binds tighter than OrElse, so this closes every HistoryWindow and only those
            ' analyzer windows without an MDI parent. The list is copied because closing changes
            ' OpenForms.
            For Each window As Form In Application.OpenForms.OfType(Of Form)().Where(Function(f) TypeOf f Is UI_Management.HistoryWindow OrElse
                                                                                             TypeOf f Is UI_Management.AnalyzerWindowfrm AndAlso f.MdiParent Is Nothing).ToList()
                window.Close()
            Next
            host.Close()
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' A direct comparison whose first report is missing from the reference folder still shows
    ''' the analyzer window, with the report that both folders hold.
    ''' </summary>
    <Fact>
    Public Sub DirectComparisonShowsTheWindowWhenTheFirstReportHasNoReferenceFile()
        Dim folder As String = Prepare("CUSTOM")
        ' AppPools exists only in the compared folder and is listed first, so the comparison must
        ' skip it and still go on to WebSites.
        File.WriteAllLines(Path.Combine(folder, "Compared", "AppPools.csv"), {"Application Pools,WEB02,12/14/2026", "Pool Name,Runtime", "DefaultAppPool,v4.0"})
        host.Show()
        Call New UI_Management.ARKAnalyzer(host).StartDirectcomparision(host, New List(Of String) From {"AppPools", "WebSites"}, Path.Combine(folder, "Reference"),
            New List(Of String) From {Path.Combine(folder, "Compared")}, "CUSTOM")

        Dim window = DirectCast(Assert.Single(host.MdiChildren), UI_Management.AnalyzerWindowfrm)
        ' Only WebSites, the report found in both folders, appears under the tree's second level.
        Assert.Equal("WebSites", window.tvwreports.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().Single().Text)
    End Sub

    ''' <summary>
    ''' A direct comparison leaves the two report files closed, so a new report can be written over
    ''' them (a file left open fails the write with a sharing violation).
    ''' </summary>
    <Fact>
    Public Sub ComparedReportsCanBeWrittenAgainAfterADirectComparison()
        Dim folder As String = Prepare("CUSTOM")
        CompareDirectly(folder, "CUSTOM")

        For Each side In {"Reference", "Compared"}
            ' No assertion is needed: WriteAllLines throws an IOException if the comparison left
            ' either file open, and that fails the test.
            File.WriteAllLines(Path.Combine(folder, side, "WebSites.csv"), {"Web Sites,WEB01,12/15/2026", "Site Name,Port,Physical Path"})
        Next
    End Sub

    ''' <summary>
    ''' Both comparisons of ARKWE files store the compared file's record count as they store the
    ''' reference file's. The report has no comparison settings, so no later step counts again.
    ''' </summary>
    <Fact>
    Public Sub ComparisonsOfARKWEFilesStoreTheComparedRecordCount()
        Dim folder As String = Prepare("ARKWE")
        ' Other is not registered in the comparison settings, unlike WebSites, so no later step
        ' recounts its records.
        Dim reference As String = Path.Combine(folder, "Reference", "Other.csv"), compared As String = Path.Combine(folder, "Compared", "Other.csv")
        File.Copy(Path.Combine(folder, "Reference", "WebSites.csv"), reference)
        File.Copy(Path.Combine(folder, "Compared", "WebSites.csv"), compared)
        UI_Management.ModFunction.Product = "ARKWE"
        Dim analyzer As New UI_Management.ARKAnalyzer(host)
        ' Both comparison methods run on the same pair of files, each with its own fresh
        ' ReportSelectionInfo.
        For Each compare As Func(Of String, String, ARK_Data_Management.ReportSelectionInfo, Boolean) In New Func(Of String, String, ARK_Data_Management.ReportSelectionInfo, Boolean)() {
                AddressOf analyzer.GetComparisonDetails, AddressOf analyzer.GetComparisonDetails_CustomCompare}
            Dim info As New ARK_Data_Management.ReportSelectionInfo With {.Productname = "ARKWE", .AbsoluteReport = "Other"}
            info.GetTargetFolder.Add(Path.Combine(folder, "Compared"))
            compare(reference, compared, info)
            ' Both copied files have the same number of lines, so the compared count must equal
            ' the reference count. The test expects 4 for each.
            Assert.Equal({4L, 4L}, {info.TotalReferenceRecordProcessed, info.TotalTargetRecordProcessed})
        Next
    End Sub
End Class
