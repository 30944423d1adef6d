Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.ARKIIS
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Xunit

''' <summary>
''' Built-in reports, export and print of a report and Customize, run in the
''' program's own main window (the default instance its report windows use) from the step after
''' its licence check, with the stand-in's servers WEB01 and WEB02 in the server list. The modal
''' dialogs are answered, in turn, by the steps queued with Answer.
''' </summary>
Public Class BuiltinExportTests
    Implements IDisposable

    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
    Private ReadOnly dataFolder As String = NewDataFolder("builtin")
    Private ReadOnly exportFolder As String = Path.Combine(dataFolder, "Export")
    Private ReadOnly writer As IErrorLogWriter
    Private ReadOnly main As MainForm
    Private ReadOnly answers As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
    Private ReadOnly answerer As New Timer With {.Interval = 100}
    Private ReadOnly messages As New List(Of String)
    ''' <summary>The program's My.Forms, whose default instances its windows refer to.</summary>
    Private Shared ReadOnly ProgramForms As Object = GetType(MainForm).Assembly.GetType("Pelvera.ARKIIS.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)

    Private Shared Function DefaultForm(ByVal name As String) As PropertyInfo
        Return ProgramForms.GetType().GetProperty(name)
    End Function

    Public Sub New()
        writer = ErrorLog.CreateErrorLogWriter(LogFileType.TextFile)
        writer.ErrorLogPath = dataFolder
        EvalChecker.CheckEval(False, False)
        Dim db As New DataBase()
        Assert.True(db.CheckandCreateDB(dataFolder, False))
        Call New DBSupport().InsertValuesforBuiltinReports()
        db.AddServerToDB(New List(Of String) From {"WEB01", "WEB02"})
        Environment.SetEnvironmentVariable("ARKIIS_PRINTER_ROOT", dataFolder)
        ' Shown's licence check (MainForm.OnShown) is left out: Mono raises Shown once, after Load,
        ' unless its flag says it is raised already.
        main = DirectCast(DefaultForm("MainForm").GetValue(ProgramForms), MainForm)
        AddHandler main.Load, Sub() GetType(Form).GetField("shown_raised", Flags).SetValue(main, True)
        main.Show()
        ' A dialog's answer is posted, so that the timer ticks on for the dialogs it opens in turn.
        AddHandler answerer.Tick, Sub()
                                      If answers.Count = 0 Then Return
                                      Dim dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType().Name = answers.Peek().Key AndAlso f.Visible)
                                      If dialog IsNot Nothing Then main.BeginInvoke(answers.Dequeue().Value, dialog)
                                  End Sub
        answerer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        answerer.Dispose()
        For Each form As String In {"MainForm", "WebSites", "ApplicationPools", "frmBuiltinReport"}
            DefaultForm(form).SetValue(ProgramForms, Nothing)
        Next
        ErrorLog.CloseErrorLogWriter(writer)
        File.Delete(InstallStateFile)
        Directory.Delete(dataFolder, True)
    End Sub

    ''' <summary>Queues a step that acts on the dialog of that type once it is open.</summary>
    Private Sub Answer(ByVal dialogType As String, ByVal action As Action(Of Form))
        answers.Enqueue(New KeyValuePair(Of String, Action(Of Form))(dialogType, action))
    End Sub

    ''' <summary>Answers the next message box, keeping its text.</summary>
    Private Sub AnswerMessage()
        Answer("MessageBoxForm", Sub(box)
                                     messages.Add(CStr(box.GetType().GetField("msgbox_text", Flags).GetValue(box)))
                                     box.Close()
                                 End Sub)
    End Sub

    ''' <summary>Picks a node (its path in the tree) and a server in Built-in Reports, then OK.</summary>
    Private Sub AnswerBuiltinReport(ByVal report As String, ByVal server As String)
        Answer("frmBuiltinReport", Sub(dialog)
                                       Dim picker As frmBuiltinReport = DirectCast(dialog, frmBuiltinReport)
                                       Dim nodes As New List(Of TreeNode)
                                       Dim add As Action(Of TreeNodeCollection) = Sub(level)
                                                                                      For Each node As TreeNode In level
                                                                                          nodes.Add(node)
                                                                                          add(node.Nodes)
                                                                                      Next
                                                                                  End Sub
                                       add(picker.tvwBuiltinReports.Nodes)
                                       picker.tvwBuiltinReports.SelectedNode = nodes.First(Function(n) n.FullPath = report)
                                       picker.cboServers.Text = server
                                       picker.cmdOK.PerformClick()
                                   End Sub)
    End Sub

    ''' <summary>Sets the report viewer's export dialog (format, time-stamped sub-folder), then OK or Cancel.</summary>
    Private Sub AnswerExport(ByVal exportFormat As String, ByVal isTimeStamped As Boolean, Optional ByVal button As String = "OK")
        Answer("ExportDialog", Sub(dialog)
                                   dialog.Controls.OfType(Of ComboBox)().First().Text = exportFormat
                                   dialog.Controls.OfType(Of CheckBox)().First().Checked = isTimeStamped
                                   dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
                               End Sub)
        If button = "OK" Then AnswerMessage()
    End Sub

    Private Shared Sub Click(ByVal item As Object)
        item.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>The given columns of each row of a grid, joined by spaces.</summary>
    Private Shared Function Rows(ByVal grid As DataGridView, ParamArray columns As Integer()) As String()
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(" ", columns.Select(Function(c) Convert.ToString(r.Cells(c).Value)))).ToArray()
    End Function

    Private Function ReportWindow() As frmBuiltinReportsData
        Return DirectCast(main.ActiveMdiChild, frmBuiltinReportsData)
    End Function

    ''' <summary>
    ''' The toolbar, Report and New open Built-in Reports; a report of each category shows the
    ''' rows its query selects on the server picked; the server's "..." runs it again on another.
    ''' OK without a report picked is refused with the code's message.
    ''' </summary>
    <Fact>
    Public Sub BuiltinReportsOfEachCategoryShowTheirRowsAndRunAgainOnAnotherServer()
        AnswerBuiltinReport("Web Sites Reports", "WEB02")
        AnswerMessage()
        AnswerBuiltinReport("Web Sites Reports\Web Site Settings\Web Site General Settings", "WEB02")
        Click(main.BuiltinReports)
        Assert.Equal({"Please select a built-in report."}, messages.ToArray())
        Assert.Equal({"WEB02 Default Web Site http 8081", "WEB02 Default Web Site https 443", "WEB02 Intranet http 8080", "WEB02 Reports http 8090"}, Rows(ReportWindow().BuiltinReportsDataGrid, 0, 1, 3, 5))

        AnswerBuiltinReport("Web Sites Reports\ASP.NET Settings\Trust Levels", "WEB01")
        Click(main.BuiltinReportsmenuitem)
        Assert.Equal({"Default Web Site Full", "Intranet Medium", "Extranet Full"}, Rows(ReportWindow().BuiltinReportsDataGrid, 1, 3))

        AnswerBuiltinReport("Virtual Directories Reports\Web Site Settings\Default Documents", "WEB02")
        Click(main.BuiltInReportsToolStripMenuItem)
        Assert.Equal({"Default Web Site/images index.htm", "Default Web Site/images default.aspx", "Intranet/docs Default.htm", "Intranet/docs index.htm", "Intranet/docs iisstart.htm", "Intranet/docs default.aspx"}, Rows(ReportWindow().BuiltinReportsDataGrid, 1, 5))

        AnswerBuiltinReport("Application Pools Reports\CPU", "WEB02")
        Click(main.BuiltinReports)
        Assert.Equal({"DefaultAppPool 0 NoAction", "ShopPool 50000 KillW3wp", "IntranetPool 0 NoAction", "ReportsPool 20000 KillW3wp"}, Rows(ReportWindow().BuiltinReportsDataGrid, 1, 2, 3))

        Answer("ConnectServer", Sub(dialog)
                                    Dim connect As ConnectServer = DirectCast(dialog, ConnectServer)
                                    connect.lstServerList.SelectedItem = "WEB01"
                                    connect.GetType().GetMethod("lstServerList_Click", Flags).Invoke(connect, {connect, EventArgs.Empty})
                                    connect.OK_Button.PerformClick()
                                End Sub)
        ReportWindow().cmdBrowseforServer.PerformClick()
        Assert.Equal("WEB01", ReportWindow().txtSelectedServer.Text)
        Assert.Equal({"WEB01 DefaultAppPool", "WEB01 ShopPool", "WEB01 IntranetPool", "WEB01 ExtranetPool"}, Rows(ReportWindow().BuiltinReportsDataGrid, 0, 1))
        Assert.Equal(4, main.MdiChildren.OfType(Of frmBuiltinReportsData)().Count())
    End Sub

    ''' <summary>
    ''' Each of the three Built-in Reports commands opens its report window and leaves no hidden
    ''' Built-in Reports window behind in the main window.
    ''' </summary>
    <Fact>
    Public Sub BuiltinReportsCommandsLeaveNoHiddenWindowBehind()
        For Each command As Object In {main.BuiltinReports, main.BuiltinReportsmenuitem, main.BuiltInReportsToolStripMenuItem}
            AnswerBuiltinReport("Application Pools Reports\CPU", "WEB02")
            Click(command)
        Next
        Assert.Equal(3, main.MdiChildren.OfType(Of frmBuiltinReportsData)().Count())
        Assert.Empty(main.MdiChildren.OfType(Of frmBuiltinReport)())
    End Sub

    ''' <summary>
    ''' Export on a Web Sites, an Application Pools and a built-in report window writes the rows
    ''' through the report viewer, in the format picked, into the export folder or its
    ''' time-stamped sub-folder; Cancel writes nothing. Print Preview shows the viewer, whose Print
    ''' sends the pages to the printer picked (none here: the printer stand-in's default).
    ''' </summary>
    <Fact>
    Public Sub ExportWritesTheReportRowsAndPrintPreviewPrintsThem()
        Click(main.WebSitesSettingsToolStripMenuItem)
        AnswerExport("CSV", True)
        Click(DirectCast(main.ActiveMdiChild, WebSites).ExportIcon)
        Dim csv As String() = File.ReadAllLines(Directory.GetFiles(exportFolder, "*.csv", SearchOption.AllDirectories).Single())
        Assert.Equal(exportFolder, Path.GetDirectoryName(Path.GetDirectoryName(Directory.GetFiles(exportFolder, "*.csv", SearchOption.AllDirectories).Single())))
        Assert.Equal({"WEB01,Default Web Site,1,http,*,80", "WEB01,Intranet,2,http,*,8080", "WEB01,Extranet,3,http,*,81"},
                     csv.Where(Function(line) line.Contains(",http,")).Select(Function(line) String.Join(",", line.Split(","c).Take(6))))

        Click(main.ApplicationPoolToolStripMenuItem)
        AnswerExport("XLS", False, "Cancel")
        AnswerExport("XLS", False)
        Click(DirectCast(main.ActiveMdiChild, ApplicationPools).ExportIcon)
        Click(DirectCast(main.ActiveMdiChild, ApplicationPools).ExportIcon)
        Using stream As New FileStream(Directory.GetFiles(exportFolder, "*.xls").Single(), FileMode.Open)
            Dim sheet = New NPOI.HSSF.UserModel.HSSFWorkbook(stream).GetSheetAt(0)
            Assert.Equal({"DefaultAppPool", "ShopPool", "IntranetPool", "ExtranetPool"}, Enumerable.Range(sheet.LastRowNum - 3, 4).Select(Function(r) sheet.GetRow(r).GetCell(1).StringCellValue))
        End Using

        AnswerBuiltinReport("Application Pools Reports\CPU", "WEB02")
        Click(main.BuiltinReports)
        For Each exportFormat As String In {"HTML", "MDB", "PDF", "TIFF"}
            AnswerExport(exportFormat, False)
            Click(ReportWindow().tbrExport)
        Next
        Dim name As String = Path.Combine(exportFolder, "Application Pools Reports - Application Pools Reports - CPU")
        Assert.Contains("<tr><td>WEB02</td><td>ReportsPool</td><td>20000</td><td>KillW3wp</td>", File.ReadAllText(name & ".html"))
        Using connection As New Jet.JetConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & name & ".mdb")
            connection.Open()
            Dim pools As New DataTable()
            pools.Load(New Jet.JetCommand("SELECT [Application Pool Name], [Limit] FROM [Application Pools Reports / Application Pools Reports / CPU]", connection).ExecuteReader())
            Assert.Equal({"DefaultAppPool 0", "ShopPool 50000", "IntranetPool 0", "ReportsPool 20000"}, pools.Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1)))
        End Using
        Assert.Equal(1, PdfSharp.Pdf.IO.PdfReader.Open(name & ".pdf").PageCount)
        Using tiff = SixLabors.ImageSharp.Image.Load(name & ".tif")
            Assert.Equal(1, tiff.Frames.Count)
        End Using

        Click(ReportWindow().tbrPrintPreview)
        Dim viewer As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType().Name = "ReportViewerForm")
        Answer("DialogForm", Sub(dialog) dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick())
        Click(viewer.Controls.OfType(Of ToolStrip)().First().Items(0))
        Assert.Equal({"Application Pools Reports - Application Pools Reports - CPU - page 1.png"}, Directory.GetFiles(Path.Combine(dataFolder, "Default")).Select(Function(f) Path.GetFileName(f)))
        viewer.Close()
    End Sub

    ''' <summary>The export dialog's OK is off while its folder or its file name is empty.</summary>
    <Fact>
    Public Sub ExportDialogRefusesAnEmptyFolderOrFileName()
        Dim okStates As New List(Of Boolean)
        Click(main.ApplicationPoolToolStripMenuItem)
        Answer("ExportDialog", Sub(dialog)
                                   Dim ok As Button = dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK")
                                   okStates.Add(ok.Enabled)
                                   For Each box As TextBox In dialog.Controls.OfType(Of TextBox)()
                                       Dim text As String = box.Text
                                       box.Text = ""
                                       okStates.Add(ok.Enabled)
                                       box.Text = text
                                   Next
                                   dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick()
                               End Sub)
        Click(DirectCast(main.ActiveMdiChild, ApplicationPools).ExportIcon)
        Assert.Equal({True, False, False}, okStates)
    End Sub

    ''' <summary>
    ''' Customize (toolbar, and Tools > Customize) asks for the active report's export folder,
    ''' file name and time-stamped sub-folder, and OK writes the report there as HTML. An empty file
    ''' name leaves OK disabled.
    ''' </summary>
    <Fact>
    Public Sub CustomizeExportsTheActiveReportWhereTheDialogSays()
        Dim okWithoutName As Boolean = True
        Dim offered As String = ""
        Click(main.ApplicationPoolToolStripMenuItem)
        Answer("CustomView", Sub(dialog)
                                 Dim view As UI_Management.CustomView = DirectCast(dialog, UI_Management.CustomView)
                                 offered = view.txtexportpath.Text.Replace("\", "/") & "|" & view.txtfilename.Text
                                 view.txtfilename.Text = ""
                                 okWithoutName = view.cmdOk.Enabled
                                 view.txtfilename.Text = "Pools"
                                 view.cmdOk.PerformClick()
                             End Sub)
        Click(main.Customize)
        Answer("CustomView", Sub(dialog)
                                 Dim view As UI_Management.CustomView = DirectCast(dialog, UI_Management.CustomView)
                                 view.txtfilename.Text = "Pools without time"
                                 view.chkTimestampedexport.Checked = False
                                 view.cmdOk.PerformClick()
                             End Sub)
        Click(main.CusToolStripMenuItem)

        Assert.Equal(exportFolder & "|Application Pools Report - WEB01", offered)
        Assert.False(okWithoutName)
        Dim stamped As String = Directory.GetFiles(exportFolder, "Pools.html", SearchOption.AllDirectories).Single()
        Assert.Matches("^\d{4}-\d{2}-\d{1,2} \d{1,2}\.\d{1,2}\.\d{1,2}$", Path.GetFileName(Path.GetDirectoryName(stamped)))
        For Each file As String In {stamped, Path.Combine(exportFolder, "Pools without time.html")}
            Dim html As String = System.IO.File.ReadAllText(file)
            Assert.Contains("<tr><td>WEB01</td><td>ShopPool</td><td>v2.0</td><td>false</td><td>Classic</td>", html)
            Assert.Contains("<td>ExtranetPool</td>", html)
        Next
    End Sub

End Class
