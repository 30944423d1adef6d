Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.ARKIIS
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Xunit

''' <summary>
''' Custom reports, started from the main window's commands after its licence check:
''' the window the program's forms name (My.Forms.MainForm), shown as MainProgramTests shows it,
''' its Shown licence check left out. While a command runs its
''' dialogs modally, a timer works them: one step a tick, once the step's form is open; clicks are
''' posted, so that a dialog they open runs in the message loop; each message box is noted and
''' answered Yes.
''' </summary>
Public Class CustomReportTests
    Implements IDisposable

    ''' <summary>
    ''' Instance members only. The static Forms property is looked up with its own flags in the
    ''' constructor.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
    Private ReadOnly dataFolder As String = NewDataFolder("custom")
    Private ReadOnly currentFolder As String = Environment.CurrentDirectory
    Private ReadOnly writer As IErrorLogWriter
    ''' <summary>
    ''' Shared by the constructor and the second test, which fills the database directly before
    ''' running any command.
    ''' </summary>
    Private ReadOnly db As New DataBase
    Private ReadOnly main As MainForm
    Private ReadOnly messages As New List(Of String)

    Public Sub New()
        ' A text file log kept in dataFolder, so it is removed with the folder.
        writer = ErrorLog.CreateErrorLogWriter(LogFileType.TextFile)
        writer.ErrorLogPath = dataFolder
        Assert.True(db.CheckandCreateDB(dataFolder, False))
        ' The program works in its data folder (My.MyApplication's Startup).
        Environment.CurrentDirectory = dataFolder
        Dim forms As Object = GetType(MainForm).Assembly.GetType("Pelvera.ARKIIS.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        ' The property value is untyped, so late binding converts it to MainForm.
        main = forms.GetType().GetProperty("MainForm").GetValue(forms)
        main.WindowState = FormWindowState.Normal
        AddHandler main.Load, Sub() GetType(Form).GetField("shown_raised", Flags).SetValue(main, True)
        main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        main.Dispose()
        Environment.CurrentDirectory = currentFolder
        ErrorLog.CloseErrorLogWriter(writer)
        File.Delete(InstallStateFile)
        Directory.Delete(dataFolder, True)
    End Sub

    Private Sub Run(ByVal command As Action, ByVal ParamArray steps() As Action)
        ' Steps run in the order given, at most one per tick.
        Dim pending As New Queue(Of Action)(steps)
        ' Counts failed attempts over the whole run, not per step.
        Dim tries As Integer = 0
        Dim lastTop As Form = Nothing
        ' Created per run and ticking every 50 ms from the modal loops the command opens.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms
                                       Dim text As FieldInfo = open.GetType().GetField("msgbox_text", Flags)
                                       ' A visible message box is noted and answered Yes, which
                                       ' closes it. The tick then ends without running a step.
                                       If text IsNot Nothing AndAlso open.Visible Then
                                           messages.Add(CStr(text.GetValue(open)))
                                           open.DialogResult = DialogResult.Yes
                                           Return
                                       End If
                                   Next
                                   ' A step waits one tick more after another form came on top.
                                   Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
                                   ' When a different form has come on top, it is remembered, and
                                   ' the step waits until it is still on top one tick later.
                                   If top IsNot lastTop Then lastTop = top : Return
                                   If pending.Count = 0 Then Return
                                   Try
                                       ' The step is removed only after it succeeds. An
                                       ' InvalidOperationException leaves it queued, and it is
                                       ' tried again next tick.
                                       pending.Peek()()
                                       pending.Dequeue()
                                   Catch ex As InvalidOperationException
                                       ' Its form is not on top yet; after 20 s the dialogs are closed.
                                       tries += 1
                                       ' 400 failed tries at 50 ms is about 20 s. Every form but
                                       ' main is then closed, so the command returns and the
                                       ' empty-queue assert reports the steps left.
                                       If tries = 400 Then Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot main).ToList().ForEach(Sub(f) f.Close())
                                   End Try
                               End Sub
        timer.Start()
        Try
            ' The command runs synchronously; its dialogs' message loops dispatch the ticks. The
            ' timer is disposed even if the command throws.
            command()
        Finally
            timer.Dispose()
        End Try
        Assert.Empty(pending)
    End Sub

    Private Function Command(ByVal name As String) As Action
        ' Calls the private menu handler by name with main as sender, as a click on it would.
        Return Sub() GetType(MainForm).GetMethod(name, Flags).Invoke(main, New Object() {main, EventArgs.Empty})
    End Function

    ''' <summary>The form on top (the last shown that is visible), when it is of the type named.</summary>
    Private Shared Function Open(ByVal form As String) As Form
        ' The last visible form in OpenForms counts as the one on top.
        Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
        If top Is Nothing OrElse top.GetType().Name <> form Then Throw New InvalidOperationException(form & " is not on top")
        Return top
    End Function

    Private Shared Function Item(Of T As Control)(ByVal form As String, ByVal name As String) As T
        ' Single throws InvalidOperationException both when the control is missing and when there
        ' are several. Like a form that is not on top, Run then retries the step.
        Return CType(Open(form).Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Sub Click(ByVal form As String, ByVal button As String)
        Dim target As Button = Item(Of Button)(form, button)
        ' The click is posted, so this tick ends before any dialog the button opens starts its own
        ' loop.
        target.BeginInvoke(New Action(AddressOf target.PerformClick))
    End Sub

    ''' <summary>A double click on an item of a field list moves it to the other list.</summary>
    Private Shared Sub DoubleClick(ByVal list As String, ByVal field As String)
        Dim box As ListBox = Item(Of ListBox)("frmCustomReports", list)
        box.SelectedItem = field
        ' OnDoubleClick is protected, so it is called by reflection after the item is selected.
        GetType(Control).GetMethod("OnDoubleClick", Flags).Invoke(box, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>In the CustomFields dialog: Add a field, then Add each of its values.</summary>
    Private Shared Sub AddField(ByVal field As String, ByVal ParamArray values() As String)
        Item(Of TextBox)("CustomFields", "txtColumnName").Text = field
        ' These clicks run directly in the same tick. Each Item call still checks that
        ' CustomFields is on top.
        Item(Of Button)("CustomFields", "cmdAddFields").PerformClick()
        For Each value As String In values
            Item(Of TextBox)("CustomFields", "txtColumnValue").Text = value
            Item(Of Button)("CustomFields", "cmdAddValues").PerformClick()
        Next
    End Sub

    ''' <summary>The wizard's last step: name, description, Finish.</summary>
    Private Shared Sub Finish(ByVal name As String)
        Item(Of TextBox)("frmCustomReports", "txtReportName").Text = name
        Item(Of TextBox)("frmCustomReports", "txtReportDescription").Text = name & " of the sites"
        Click("frmCustomReports", "cmdNext")
    End Sub

    Private Shared Sub SelectReport(ByVal name As String)
        For Each report As ListViewItem In Item(Of ListView)("frmEditCustomReports", "lstReportDetails").Items
            ' Every other item is deselected, so only the named report stays selected.
            report.Selected = report.Text = name
        Next
    End Sub

    ''' <summary>Step 3: a custom field's value chosen on the first grid row of a server's site.</summary>
    Private Shared Sub Choose(ByVal server As String, ByVal site As String, ByVal value As String)
        Dim grid As DataGridView = Item(Of DataGridView)("frmEditCustomReports", "summaryGrid")
        ' Cells are compared to strings by late binding. The first row matching server and site
        ' gets its fourth cell set to the value.
        grid.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(0).Value = server AndAlso r.Cells(1).Value = site).Cells(3).Value = value
    End Sub

    Private Function Rows(ByVal query As String) As List(Of String)
        Dim result As New List(Of String)
        Using connection As New Jet.JetConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(dataFolder, "IISGlobalDatabase.mdb"))
            connection.Open()
            Dim command As Data.Common.DbCommand = connection.CreateCommand()
            command.CommandText = query
            Using reader As Data.Common.DbDataReader = command.ExecuteReader()
                Do While reader.Read()
                    ' Fields are joined with spaces, and Convert.ToString turns a null field into
                    ' "". An empty value therefore leaves a trailing space, as in "Environment ".
                    result.Add(String.Join(" ", Enumerable.Range(0, reader.FieldCount).Select(Function(i) Convert.ToString(reader(i)))))
                Loop
            End Using
        End Using
        Return result
    End Function

    Private Function Tables() As List(Of String)
        ' The catalog is created and its tables enumerated late-bound, over the same database file
        ' Rows reads.
        Dim catalog As Object = CreateObject("ADOX.Catalog")
        catalog.ActiveConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & Path.Combine(dataFolder, "IISGlobalDatabase.mdb")
        Dim names As New List(Of String)
        For Each table As Object In catalog.Tables
            names.Add(table.Name)
        Next
        Return names
    End Function

    ''' <summary>
    ''' Toolbar Custom Reports; New (no custom field chosen first; the fields Owner and
    ''' Environment made in the CustomFields dialog), New again (a name that exists first), Edit
    ''' (Environment taken out), Delete of the second report.
    ''' </summary>
    <Fact>
    Public Sub CustomReportsAreCreatedEditedAndDeleted()
        ' The command runs with these steps worked in order. Each Next or Finish that is refused
        ' produces a message box instead of moving on, as the list below expects.
        Run(Command("CustomReports_Click"),
            Sub() Click("frmEditCustomReports", "cmdNew"),
            Sub() Click("frmCustomReports", "cmdNext"),
            Sub() Click("frmCustomReports", "cmdNext"),
            Sub() Click("frmCustomReports", "cmdAddColumn"),
            Sub() AddField("Owner", "Alice", "Bob"),
            Sub() AddField("Environment"),
            Sub() Click("CustomFields", "cmdOK"),
            Sub() DoubleClick("lstAvailableCustomFields", "Owner"),
            Sub() DoubleClick("lstAvailableCustomFields", "Environment"),
            Sub() Click("frmCustomReports", "cmdNext"),
            Sub() Finish("Web Audit"),
            Sub() Click("frmEditCustomReports", "cmdNew"),
            Sub() Click("frmCustomReports", "cmdNext"),
            Sub() DoubleClick("lstAvailableCustomFields", "Owner"),
            Sub() Click("frmCustomReports", "cmdNext"),
            Sub() Finish("Web Audit"),
            Sub() Finish("Site Owners"),
            Sub() SelectReport("Web Audit"),
            Sub() Click("frmEditCustomReports", "cmdEdit"),
            Sub() DoubleClick("lstSelectedCustomFields", "Environment"),
            Sub() Click("frmCustomReports", "cmdNext"),
            Sub() Click("frmCustomReports", "cmdNext"),
            Sub() Click("frmCustomReports", "cmdNext"),
            Sub() SelectReport("Site Owners"),
            Sub() Click("frmEditCustomReports", "cmdDelete"),
            Sub() Click("frmEditCustomReports", "cmdClose"))

        ' All four boxes came up in step order and were answered Yes: a Next with no field, the
        ' duplicate name, the delete, and the close.
        Assert.Equal({"Select atleast one custom field to proceed.", "Custom Report 'Web Audit' already exists",
                      "Do you want to delete the custom report 'Site Owners' ?", "Are you sure you want to close Custom Reports wizard?"}, messages)
        ' Only Web Audit remains. After the edit its custom fields hold Owner alone.
        Assert.Equal({"Web Audit Server name,Web Site Name,Site Index Owner 1"}, Rows("SELECT [Custom Report Name],[Default Fields],[Custom Fields],[Sno] FROM tblCustomReports"))
        ' Owner has two values. Environment was made without values, so its value column is empty.
        Assert.Equal({"Owner Alice", "Owner Bob", "Environment "}, Rows("SELECT [Custom Field Name],[Custom Field Value] FROM tblCustomFields"))
        ' The report's data table is named after it with spaces turned to underscores, and the
        ' deleted report's table is gone.
        Assert.Contains("tblData_Web_Audit", Tables())
        Assert.DoesNotContain("tblData_Site_Owners", Tables())
    End Sub

    ''' <summary>
    ''' Report > Custom Reports, Next with the saved server WEB01 (an unknown server added
    ''' first), a value chosen, Finish; again with WEB02 added, whose sites join the saved rows;
    ''' the report window exported; its Delete refused while it is open (New > Custom Reports).
    ''' </summary>
    <Fact>
    Public Sub CustomReportCollectsTheChosenServersSitesAndShowsThem()
        Dim customFields As New ListBox
        customFields.Items.Add("Owner")
        ' The report, its data table, Owner's values Alice and Bob, and server WEB01 are stored
        ' directly, before any window opens.
        db.StoreCustomReportsInformation("Web Audit", "Site owners", "Web Site", "General", "Server name,Web Site Name,Site Index", customFields)
        db.CreateCustomReportTable("Web Audit", "Server name,Web Site Name,Site Index", customFields, "IISGlobalDatabase.mdb", False)
        Dim values As New TreeView
        values.Nodes.Add("Owner", "Owner").Nodes.AddRange({New TreeNode("Alice"), New TreeNode("Bob")})
        db.UpdateCustomFields("", "", values)
        db.AddServerToDB(New List(Of String) From {"WEB01"})

        ' The unknown server NOSUCH is added before the first Next and gives the first message
        ' below. Intranet on WEB01 gets Alice.
        Run(Command("CutomReportsmenuitem_Click"),
            Sub() Click("frmEditCustomReports", "cmdNext"),
            Sub() Item(Of TextBox)("frmEditCustomReports", "txtServerName").Text = "NOSUCH",
            Sub() Click("frmEditCustomReports", "cmdAddServer"),
            Sub() Click("frmEditCustomReports", "cmdNext"),
            Sub() Choose("WEB01", "Intranet", "Alice"),
            Sub() Click("frmEditCustomReports", "cmdNext"))
        ' WEB02 is added and checked under the first root of the server tree, so its sites join
        ' the rows already saved.
        Run(Command("CutomReportsmenuitem_Click"),
            Sub() Click("frmEditCustomReports", "cmdNext"),
            Sub() Item(Of TextBox)("frmEditCustomReports", "txtServerName").Text = "WEB02",
            Sub() Click("frmEditCustomReports", "cmdAddServer"),
            Sub() Item(Of TreeView)("frmEditCustomReports", "tvwServers").Nodes(0).Nodes("WEB02").Checked = True,
            Sub() Click("frmEditCustomReports", "cmdNext"),
            Sub() Choose("WEB02", "Reports", "Bob"),
            Sub() Click("frmEditCustomReports", "cmdNext"))
        ' The report window is still open after the second run and must be on top.
        Dim report As Form = Open("frmCustomReportsData")
        ' The export is run with the same Run loop, choosing CSV and pressing the dialog's accept
        ' button.
        Run(Sub() report.Controls.OfType(Of ToolStrip).Single().Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Export").PerformClick(),
            Sub() Open("ExportDialog").Controls.OfType(Of ComboBox).Single().SelectedItem = "CSV",
            Sub() Open("ExportDialog").AcceptButton.PerformClick())
        ' The delete is refused because the report window is still open, and the wizard is then
        ' closed.
        Run(Command("CustomReportstoolStripMenuitem_Click"),
            Sub() Click("frmEditCustomReports", "cmdDelete"),
            Sub() Click("frmEditCustomReports", "cmdClose"))

        ' The rows from the first run come first, then WEB02's rows. Only the rows chosen in step
        ' 3 carry an owner.
        Dim expected As String() = {"WEB01 Default Web Site ", "WEB01 Default Web Site ", "WEB01 Default Web Site ", "WEB01 Intranet Alice", "WEB01 Extranet ",
                                    "WEB02 Default Web Site ", "WEB02 Default Web Site ", "WEB02 Intranet ", "WEB02 Reports Bob"}
        Assert.Equal(expected, Rows("SELECT [Server name],[Web Site Name],[Owner] FROM tblData_Web_Audit"))
        ' The open window's grid shows the same rows; cells 0, 1 and 3 are server, site and owner.
        Assert.Equal(expected, report.Controls.OfType(Of DataGridView).Single().Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & " " & r.Cells(1).Value & " " & r.Cells(3).Value))
        ' The CSV row holds server, site, site index and owner, followed by a trailing comma.
        Assert.Contains("WEB02,Reports,4,Bob,", File.ReadAllText(Path.Combine(dataFolder, "Export", "Custom Reports - Web Audit.csv")))
        Assert.Equal({"RPC server is unavailable.", "Report exported to " & Path.Combine(dataFolder, "Export"),
                      "Do you want to delete the custom report 'Web Audit' ?", "The custom report 'Web Audit' is currently in use. Unable to delete the report.",
                      "Are you sure you want to close Custom Reports wizard?"}, messages)
    End Sub

End Class
