Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.ARKIIS.Common
Imports Xunit

' The program keeps process-wide state that the tests of every area touch (the active error log
' writer, the data folder's databases), so test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The data folder is Product.GetApplicationStartupPath: under the test host, which has no installer
' state beside it, the common application data folder's ARKIIS7. Each test works in a folder of its
' own inside it, named through the relative database names the methods accept, except the saved
' filter one, whose methods use the data folder itself.
Public Class CommonDatabaseTests

    Private Shared ReadOnly DataDatabases As String() = {"WebSiteData.mdb", "WebSiteDotNetData.mdb", "WebSiteVirDirData.mdb", "AppPoolDataDB.mdb", "ApplicationWebSiteData.mdb", "ApplicationDotNetData.mdb"}

    ' A new folder inside the data folder (its name is returned); errors are logged into it.
    Private Shared Function NewFolder(ByRef folder As String) As String
        Dim name As String = "test-" & Guid.NewGuid().ToString("N")
        folder = Path.Combine(Product.GetApplicationStartupPath(), name)
        Directory.CreateDirectory(folder)
        Pelvera.Office.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Office.Application.Logging.LogFileType.TextFile).ErrorLogPath = folder
        Return name
    End Function

    Private Shared Function TableNames(file As String) As List(Of String)
        Dim catalog As Object = CreateObject("ADOX.Catalog")
        catalog.ActiveConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & file
        Dim names As New List(Of String)
        For Each table As Object In catalog.Tables
            If table.Type = "TABLE" Then names.Add(table.Name)
        Next
        Return names
    End Function

    <Fact>
    Public Sub CheckandCreateDBCreatesEveryDatabaseThenEmptiesOnlyTheDataOnes()
        Dim folder As String = Nothing
        Dim name As String = NewFolder(folder)
        Dim db As New DataBase()

        Assert.True(db.CheckandCreateDB(folder, False))
        Assert.Equal(37, TableNames(Path.Combine(folder, "IISGlobalDatabase.mdb")).Count)
        Assert.Equal({"tblSavedFilterColumnsList", "tblSavedFilterConditions", "tblSavedFilters"}, TableNames(Path.Combine(folder, "SavedFilters.src")).OrderBy(Function(n) n))
        Assert.Equal({30, 28, 32, 8, 29, 14}, DataDatabases.Select(Function(n) TableNames(Path.Combine(folder, n)).Count))

        Assert.True(db.DeleteRecordForTablesCommon("INSERT INTO tblServerList ([Server Name]) VALUES ('WEB01')", folder & "\IISGlobalDatabase.mdb"))
        Assert.True(db.DeleteRecordForTablesCommon("INSERT INTO tblAppPoolGeneral ([Server name]) VALUES ('WEB01')", folder & "\AppPoolDataDB.mdb"))
        Assert.Equal(1, db.NumberOfRecords("Select Count(*) from tblAppPoolGeneral", name & "\AppPoolDataDB.mdb"))

        Assert.True(db.CheckandCreateDB(folder, False))
        Assert.Equal(0, db.NumberOfRecords("Select Count(*) from tblAppPoolGeneral", name & "\AppPoolDataDB.mdb"))
        Assert.Equal(1, db.NumberOfRecords("Select Count(*) from tblServerList where [Server Name] = 'web01'", name & "\IISGlobalDatabase.mdb"))
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub ReadRecordFillsTheGridOrShowsNoDataAvailable()
        Dim folder As String = Nothing
        Dim name As String = NewFolder(folder)
        Dim db As New DataBase()
        Assert.True(db.CheckandCreateDB(folder, False))
        For Each row As String In {"'WEB01','Default Web Site','1'", "'WEB02','Intranet','2'"}
            Assert.True(db.DeleteRecordForTablesCommon("INSERT INTO tblGeneral ([Server name],[Web Site Name],[Site Index]) VALUES (" & row & ")", folder & "\WebSiteData.mdb"))
        Next

        Using form As New Form(), grid As New DataGridView()
            form.Controls.Add(grid)
            Dim executed As Boolean
            db.ReadRecord("Select [Server name],[Web Site Name] from tblGeneral where [Site Index] = '2'", grid, name & "\WebSiteData.mdb", False, executed)
            Assert.True(executed)
            Assert.Equal(1, grid.Rows.Count)
            Assert.Equal("Intranet", grid.Rows(0).Cells("Web Site Name").Value)

            db.ReadRecord("Select [Server name] from tblGeneral where [Server name] = 'WEB03'", grid, name & "\WebSiteData.mdb", False, executed)
            Assert.True(executed)
            Assert.Equal("No data available", grid.Rows(0).Cells(0).Value)
        End Using
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub SavedFilterWrittenThroughAdoNarrowsTheReportQueryUntilDeleted()
        Dim folder As String = Nothing
        NewFolder(folder)
        Dim dataFolder As String = Product.GetApplicationStartupPath()
        Dim db As New DataBase()
        Assert.True(db.CheckandCreateDB(dataFolder, False))
        Dim reportID As String = Path.GetFileName(folder)
        For Each row As String In {"'WEB01','Default Web Site'", "'WEB02','Intranet'"}
            Assert.True(db.DeleteRecordForTablesCommon("INSERT INTO tblGeneral ([Server name],[Web Site Name],[Site Index]) VALUES (" & row & ",'" & reportID & "')", dataFolder & "\WebSiteData.mdb"))
        Next

        ' The filter is saved as the saved-filter dialog does it, through ADO recordsets.
        Dim connection As Object = Nothing
        Assert.True(db.OpenADOConnection(connection, dataFolder & "\SavedFilters.src"))
        Dim columns As Object = db.OpenADORecordSet("Select * from tblSavedFilterColumnsList Where 1=2", connection)
        columns.AddNew()
        columns("Filter Name") = "Intranet sites"
        columns("Report ID") = reportID
        columns("Report Type") = 0
        columns("Table Name") = "tblGeneral"
        columns("Field") = "[Server name], [Web Site Name]"
        columns.Update()
        db.CloseADORecordSet(columns)
        Dim conditions As Object = db.OpenADORecordSet("Select * from [tblSavedFilterConditions] where 1=2", connection)
        conditions.AddNew()
        conditions("Filter Name") = "Intranet sites"
        conditions("Report ID") = reportID
        conditions("Report Type") = 0
        conditions("Sno") = 1
        conditions("Condition") = "[Web Site Name] contains 'tran'"
        conditions.Update()
        db.CloseADORecordSet(conditions)
        db.CloseADOConnection(connection)
        Assert.True(db.InsertFilterCondition(reportID, "0", False, True, "", "Intranet sites"))

        Dim reportQuery As String = "Select * from tblGeneral where [Site Index] = '" & reportID & "'"
        Dim query As String = reportQuery
        Assert.True(db.GetFilterConditionforQuickFilterORAdvancedfilter(reportID, "0", reportQuery, query, False))
        Using form As New Form(), grid As New DataGridView()
            form.Controls.Add(grid)
            db.ReadRecord(query, grid, "WebSiteData.mdb")
            Assert.Equal(1, grid.Rows.Count)
            Assert.Equal("WEB02", grid.Rows(0).Cells("Server name").Value)
        End Using

        db.DeleteFilterCriteria("0", reportID)
        query = reportQuery
        Assert.True(db.GetFilterConditionforQuickFilterORAdvancedfilter(reportID, "0", reportQuery, query, False))
        Assert.Equal(reportQuery, query)
        Directory.Delete(folder, True)
    End Sub

End Class
