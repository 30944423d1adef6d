Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.ARKIIS
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Xunit

''' <summary>
''' The main program ARKIIS (Pelvera.ARKIIS). Each test has a data folder of its own, named in the
''' installer's saved state beside the program (here the test host), and starts as ARKIIS.exe's
''' Startup event does: the log, the licence check, the databases, the comparison folders and the
''' report catalogue. The stand-in licence always refuses, so the main window's licence check ends
''' the program; the tests take over at the step after that check.
''' </summary>
Public Class MainProgramTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    Private ReadOnly dataFolder As String = NewDataFolder("main")
    Private ReadOnly comparisonFolder As String = Path.Combine(dataFolder, "Comparison", Environment.UserName)
    Private ReadOnly writer As IErrorLogWriter
    Private ReadOnly db As New DataBase

    Public Sub New()
        ' The steps of My.MyApplication's Startup (its splash and its check of the program folder,
        ' which is the test host's here, left out).
        writer = ErrorLog.CreateErrorLogWriter(LogFileType.Debug)
        writer.ErrorLogPath = Path.Combine(dataFolder, "Log")
        EvalChecker.CheckEval(False, False)
        Assert.True(db.CheckandCreateDB(dataFolder, False))
        For Each folder As String In {"Baseline Data", "Compare Data"}
            Directory.CreateDirectory(Path.Combine(comparisonFolder, folder))
            Assert.True(db.CheckandCreateDB(Path.Combine(comparisonFolder, folder), True))
        Next
        If db.NumberOfRecords("select count(*) from tblReports", "IISGlobalDatabase.mdb") = 0 Then
            Call New DBSupport().InsertValuesforBuiltinReports()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(writer)
        File.Delete(InstallStateFile)
        Directory.Delete(dataFolder, True)
    End Sub

    ''' <summary>
    ''' Puts the files the program reads from its own folder beside the test host while the code
    ''' in hand runs.
    ''' </summary>
    Private Shared Sub WithProgramFiles(ByVal action As Action)
        Dim placed As New List(Of String)
        Dim built As String = Path.GetDirectoryName(New Uri(GetType(MainProgramTests).Assembly.CodeBase).LocalPath)
        Try
            For Each name As String In {"readme.txt", "License.txt", "arkiis7.chm"}
                Dim target As String = Path.Combine(Application.StartupPath, name)
                If Not File.Exists(target) Then
                    File.Copy(Path.Combine(built, name), target)
                    placed.Add(target)
                End If
            Next
            action()
        Finally
            For Each target As String In placed
                File.Delete(target)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' The main window as the program shows it, from the step after its licence check: Shown's
    ''' licence check (MainForm.OnShown) is left out, Shown's own step (the Reports pane) is run.
    ''' </summary>
    Private Shared Function OpenMainWindow() As MainForm
        Dim main As New MainForm()
        main.WindowState = FormWindowState.Normal
        ' Mono raises Shown once, after Load, unless its flag says it is raised already.
        AddHandler main.Load, Sub() GetType(Form).GetField("shown_raised", Flags).SetValue(main, True)
        main.Show()
        GetType(MainForm).GetMethod("MainForm_Shown", Flags).Invoke(main, New Object() {main, EventArgs.Empty})
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>
    ''' Runs the code in hand while answering each message box it raises; returns their texts.
    ''' </summary>
    Private Shared Function Answering(ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms
                                       Dim text As FieldInfo = open.GetType().GetField("msgbox_text", Flags)
                                       If text IsNot Nothing Then
                                           texts.Add(CStr(text.GetValue(open)))
                                           open.Close()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return texts
    End Function

    Private Shared Sub Click(ByVal item As ToolStripItem)
        item.PerformClick()
        Application.DoEvents()
    End Sub

    Private Shared Function NodeTexts(ByVal nodes As TreeNodeCollection) As String()
        Return nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    Private Function Tables(ByVal database As String) As List(Of String)
        Dim catalog As Object = CreateObject("ADOX.Catalog")
        catalog.ActiveConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & Path.Combine(dataFolder, database)
        Dim names As New List(Of String)
        For Each table As Object In catalog.Tables
            If table.Type = "TABLE" Then names.Add(table.Name)
        Next
        Return names
    End Function

    ''' <summary>
    ''' The start makes the log, every database with its tables in the data folder and the
    ''' user's comparison folders, and seeds the report catalogue; the main window's Reports pane
    ''' shows it; the end runs the analyzer's Removetable.
    ''' </summary>
    <Fact>
    Public Sub StartMakesTheDatabasesAndSeedsTheReportCatalogue()
        Dim dataDatabases As String() = {"WebSiteData.mdb", "WebSiteDotNetData.mdb", "WebSiteVirDirData.mdb", "AppPoolDataDB.mdb", "ApplicationWebSiteData.mdb", "ApplicationDotNetData.mdb"}
        For Each database As String In dataDatabases.Concat({"IISGlobalDatabase.mdb", "SavedFilters.src"})
            Assert.True(File.Exists(Path.Combine(dataFolder, database)), database)
        Next
        For Each folder As String In {"Baseline Data", "Compare Data"}
            For Each database As String In dataDatabases
                Assert.True(File.Exists(Path.Combine(comparisonFolder, folder, database)), folder & "/" & database)
            Next
        Next
        Assert.Equal(37, Tables("IISGlobalDatabase.mdb").Count)
        Assert.Equal(3, Tables("SavedFilters.src").Count)
        Assert.Equal({30, 28, 32, 8, 29, 14}, dataDatabases.Select(Function(n) Tables(n).Count))

        ' The report catalogue: the 46 built-in reports, each with its fields.
        Assert.Equal(46, db.NumberOfRecords("select count(*) from tblReports", "IISGlobalDatabase.mdb"))
        Assert.Equal(0, db.NumberOfRecords("select count(*) from tblReportSettings where [Report Fields] = ''", "IISGlobalDatabase.mdb"))

        ' The Reports pane, grouped by Category, then by Area.
        Dim main As MainForm = OpenMainWindow()
        Try
            Assert.True(main.pnlReportsbyGroup.Visible)
            Assert.Equal("Category", main.cmbGroup.Text.Trim())
            Assert.Equal({"Standard Reports", "Built-in Reports", "Custom Reports"}, NodeTexts(main.tvwReportsbyGroup.Nodes))
            Dim builtin As TreeNode = main.tvwReportsbyGroup.Nodes("Built-in Reports")
            Assert.Equal(46, builtin.Nodes.Cast(Of TreeNode).Sum(Function(category) category.Nodes.Cast(Of TreeNode).Sum(Function(subCategory) Math.Max(1, subCategory.Nodes.Count))))
            main.cmbGroup.Text = "Area"
            Assert.Equal({"Web Sites Reports", "Virtual Directories Reports", "Application Pools Reports", "Custom Reports"}, NodeTexts(main.tvwReportsbyGroup.Nodes))
            main.cmbGroup.Text = "No Grouping"
            Assert.Equal(46, main.tvwReportsbyGroup.Nodes("Built-in Reports").Nodes.Count)
        Finally
            main.Dispose()
        End Try

        ' The end: Removetable takes the analyzer's custom settings out of ComparisonSettings.xml.
        Dim settings As String = Path.Combine(dataFolder, "ComparisonSettings.xml")
        File.WriteAllText(settings, "<NewDataSet><CUSTOM><a>1</a></CUSTOM><KEEP><b>2</b></KEEP></NewDataSet>")
        Dim program As Object = Activator.CreateInstance(GetType(MainForm).Assembly.GetType("Pelvera.ARKIIS.My.MyApplication"), True)
        program.GetType().GetMethod("MyApplication_Shutdown", Flags).Invoke(program, New Object() {program, EventArgs.Empty})
        Dim left As New System.Data.DataSet()
        left.ReadXml(settings)
        Assert.False(left.Tables.Contains("CUSTOM"))
        Assert.True(left.Tables.Contains("KEEP"))
    End Sub

    ''' <summary>
    ''' Connect Server (Tools) adds the stand-in's servers WEB01 and WEB02, refuses an unknown
    ''' one with the code's message, removes one, and OK keeps the list in tblServerList.
    ''' </summary>
    <Fact>
    Public Sub ServerListAddsRefusesAndRemovesServers()
        Dim connect As New ConnectServer()
        connect._isStartFromTools = True
        connect.Show()
        For Each name As String In {"web01", "WEB02"}
            connect.txtServerName.Text = name
            connect.btnAddServer.PerformClick()
        Next
        connect.txtServerName.Text = "NOSUCH"
        Dim messages As List(Of String) = Answering(Sub() connect.btnAddServer.PerformClick())
        Assert.Equal({"RPC server is unavailable."}, messages.ToArray())
        Assert.Equal({"WEB01", "WEB02"}, connect.lstServerList.Items.Cast(Of String).ToArray())
        connect.lstServerList.SelectedIndex = 1
        connect.btnRemove.PerformClick()
        Assert.Equal({"WEB01"}, connect.lstServerList.Items.Cast(Of String).ToArray())
        connect.OK_Button.PerformClick()
        Assert.Equal("WEB01", db.LoadServers(False, "").TrimEnd(","c))

        ' The next opening lists the saved servers.
        Dim again As New ConnectServer()
        again.Show()
        Assert.Equal({"WEB01"}, again.lstServerList.Items.Cast(Of String).ToArray())
        again.Close()
    End Sub

    ''' <summary>
    ''' Help opens arkiis7.chm in the help viewer (Mono's MONO_HELP_VIEWER), Readme shows
    ''' readme.txt, About shows the licence state, License Agreement shows License.txt, and
    ''' Activate is refused.
    ''' </summary>
    <Fact>
    Public Sub HelpReadmeAboutAndLicenceOpen()
        WithProgramFiles(
            Sub()
                Dim readme As New Readme()
                readme.Show()
                Assert.Contains("Admin Report Kit for IIS 7", readme.txtReadme.Text)
                readme.Close()

                Dim about As New Dialogs.AboutDialog(True)
                about.Show()
                Assert.Contains("has expired", about.txtLicenseInfo.Text)
                Assert.Contains(dataFolder, about.txtAppDataLocation.Text)
                ' Activate: the stand-in refuses to register the product.
                about.cmdRegister.PerformClick()
                Assert.True(Product.IsEvalPeriodExpired)
                Assert.Equal(EvalTypeEnum.Expired, Product.EvalType)
                Assert.False(EvalChecker.CheckEval(True, True))
                ' Purchase: with nothing here that opens its address, the program goes on.
                Dim searchPath As String = Environment.GetEnvironmentVariable("PATH")
                Environment.SetEnvironmentVariable("PATH", dataFolder)
                Try
                    about.cmdUpgrade.PerformClick()
                Finally
                    Environment.SetEnvironmentVariable("PATH", searchPath)
                End Try
                about.Close()

                Dim licence As New Dialogs.LicenseViewerDialog()
                licence.LoadLicense()
                licence.Show()
                Application.DoEvents()
                Assert.Contains("Licence Agreement", licence.txtContent.Text)
                licence.Close()

                Dim viewer As String = Path.Combine(dataFolder, "viewer.sh")
                File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$1"" > """ & viewer & ".txt""" & vbLf)
                Process.Start("chmod", "+x """ & viewer & """").WaitForExit()
                Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", viewer)
                Dim main As MainForm = OpenMainWindow()
                Try
                    Click(main.Help)
                    For wait As Integer = 1 To 50
                        If File.Exists(viewer & ".txt") Then Exit For
                        Threading.Thread.Sleep(100)
                    Next
                    Dim helpFile As String = File.ReadAllText(viewer & ".txt").Trim()
                    Assert.Equal("arkiis7.chm", Path.GetFileName(helpFile))
                    Assert.True(File.Exists(helpFile))
                Finally
                    Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Nothing)
                    main.Dispose()
                End Try
            End Sub)
    End Sub

    ''' <summary>
    ''' With report windows open, Tile Vertically / Horizontally and Cascade arrange them,
    ''' Show Toolbar and Show Reports Pane toggle, the pane hides to its side strip and comes back,
    ''' Show Tree hides and restores the active report's tree, and Exit closes the window.
    ''' </summary>
    <Fact>
    Public Sub LayoutCommandsWorkOnOpenReportWindows()
        Dim main As MainForm = OpenMainWindow()
        Dim reports As New List(Of ApplicationPools)
        Dim messages As List(Of String) = Answering(
            Sub()
                For i As Integer = 1 To 2
                    Dim report As New ApplicationPools()
                    report.Text = " Application Pools Report - WEB01"
                    report.MdiParent = main
                    report._topTabTag = 0
                    report._bottomTabTag = -1
                    report._serverName = "WEB01"
                    report.Show()
                    reports.Add(report)
                Next
                Application.DoEvents()
            End Sub)
        Assert.Empty(messages)
        Dim first As ApplicationPools = reports(0), second As ApplicationPools = reports(1)
        Click(main.TileVertical)
        Assert.Equal(first.Top, second.Top)
        Assert.NotEqual(first.Left, second.Left)
        Click(main.TileHorizontal)
        Assert.Equal(first.Left, second.Left)
        Assert.NotEqual(first.Top, second.Top)
        Click(main.Cascade)
        Assert.NotEqual(first.Top, second.Top)
        Assert.NotEqual(first.Left, second.Left)

        Click(main.ShowToolbarToolStripMenuItem)
        Assert.False(main.Toolbar.Visible)
        Click(main.ShowToolbarToolStripMenuItem)
        Assert.True(main.Toolbar.Visible)
        Click(main.ShowActionPaneToolStripMenuItem)
        Assert.False(main.pnlReportsbyGroup.Visible)
        Click(main.ShowActionPaneToolStripMenuItem)
        Assert.True(main.pnlReportsbyGroup.Visible)

        ' Auto-hide: the pane gives way to a strip on the right; its label brings the pane back.
        Click(main.tvrHide)
        Assert.False(main.pnlReportsbyGroup.Visible)
        Assert.True(main.Controls.Contains(main.reportstatusStrip))
        main.toolStripReportButton.PerformClick()
        Assert.True(main.pnlReportsbyGroup.Visible)
        Assert.Null(main.reportstatusStrip)

        second.Activate()
        Application.DoEvents()
        Assert.Same(second, main.ActiveMdiChild)
        Dim width As Integer = second.appPoolSplitContainer.SplitterDistance
        Click(main.ShowTreeToolStripMenuItem)
        Assert.False(second._treeviewVisible)
        Assert.False(main.ShowTreeToolStripMenuItem.Checked)
        Click(main.ShowTreeToolStripMenuItem)
        Assert.True(second._treeviewVisible)
        Assert.Equal(width, second.appPoolSplitContainer.SplitterDistance)

        Click(main.ExitToolStripMenuItem)
        Assert.True(main.IsDisposed)
    End Sub

End Class
