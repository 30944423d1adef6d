Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application.Logging
Imports Xunit

Public Class CommonDatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' The order matches the table counts asserted in the first test: 30, 28, 32, 8, 29 and 14.
    ''' </summary>
    Private Shared ReadOnly DataDatabases As String() = {"WebSiteData.mdb", "WebSiteDotNetData.mdb", "WebSiteVirDirData.mdb", "AppPoolDataDB.mdb", "ApplicationWebSiteData.mdb", "ApplicationDotNetData.mdb"}
    ''' <summary>
    ''' A field initializer, so every test instance gets its own folder before the constructor sets
    ''' the log path.
    ''' </summary>
    Private ReadOnly folder As String = NewDataFolder("db")
    Private ReadOnly writer As IErrorLogWriter

    ' Each test has a data folder of its own, which the installer's saved state beside the program
    ' names; errors are logged into it.
    Public Sub New()
        writer = ErrorLog.CreateErrorLogWriter(LogFileType.TextFile)
        writer.ErrorLogPath = folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(writer)
        File.Delete(InstallStateFile)
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Late-bound ADOX catalog. Only entries of type "TABLE" are kept, so system tables and views
    ''' are excluded from the counts.
    ''' </summary>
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
        Dim db As New DataBase()

        Assert.True(db.CheckandCreateDB(folder, False))
        Assert.Equal(37, TableNames(Path.Combine(folder, "IISGlobalDatabase.mdb")).Count)
        Assert.Equal({"tblSavedFilterColumnsList", "tblSavedFilterConditions", "tblSavedFilters"}, TableNames(Path.Combine(folder, "SavedFilters.src")).OrderBy(Function(n) n))
        Assert.Equal({30, 28, 32, 8, 29, 14}, DataDatabases.Select(Function(n) TableNames(Path.Combine(folder, n)).Count))

        ' The method runs any statement given, including an INSERT, and returns True when it
        ' succeeds. It seeds one row in the global database and one in a data database.
        Assert.True(db.DeleteRecordForTablesCommon("INSERT INTO tblServerList ([Server Name]) VALUES ('WEB01')", folder & "\IISGlobalDatabase.mdb"))
        Assert.True(db.DeleteRecordForTablesCommon("INSERT INTO tblAppPoolGeneral ([Server name]) VALUES ('WEB01')", folder & "\AppPoolDataDB.mdb"))
        ' NumberOfRecords takes only a file name, which it resolves against the data folder.
        Assert.Equal(1, db.NumberOfRecords("Select Count(*) from tblAppPoolGeneral", "AppPoolDataDB.mdb"))

        ' A second call empties the data databases but keeps the global server list. The 'web01'
        ' match works because Jet text comparison ignores case.
        Assert.True(db.CheckandCreateDB(folder, False))
        Assert.Equal(0, db.NumberOfRecords("Select Count(*) from tblAppPoolGeneral", "AppPoolDataDB.mdb"))
        Assert.Equal(1, db.NumberOfRecords("Select Count(*) from tblServerList where [Server Name] = 'web01'", "IISGlobalDatabase.mdb"))
    End Sub

    <Fact>
    Public Sub ReadRecordFillsTheGridOrShowsNoDataAvailable()
        Dim db As New DataBase()
        Assert.True(db.CheckandCreateDB(folder, False))
        For Each row As String In {"'WEB01','Default Web Site','1'", "'WEB02','Intranet','2'"}
            Assert.True(db.DeleteRecordForTablesCommon("INSERT INTO tblGeneral ([Server name],[Web Site Name],[Site Index]) VALUES (" & row & ")", folder & "\WebSiteData.mdb"))
        Next

        Using form As New Form(), grid As New DataGridView()
            form.Controls.Add(grid)
            Dim executed As Boolean
            ' The last argument reports whether the query ran. With Site Index '2', only the
            ' Intranet row qualifies.
            db.ReadRecord("Select [Server name],[Web Site Name] from tblGeneral where [Site Index] = '2'", grid, "WebSiteData.mdb", False, executed)
            Assert.True(executed)
            Assert.Equal(1, grid.Rows.Count)
            Assert.Equal("Intranet", grid.Rows(0).Cells("Web Site Name").Value)

            ' A query that matches nothing still counts as executed. The grid then shows one
            ' placeholder row reading "No data available".
            db.ReadRecord("Select [Server name] from tblGeneral where [Server name] = 'WEB03'", grid, "WebSiteData.mdb", False, executed)
            Assert.True(executed)
            Assert.Equal("No data available", grid.Rows(0).Cells(0).Value)
        End Using
    End Sub

    <Fact>
    Public Sub SavedFilterWrittenThroughAdoNarrowsTheReportQueryUntilDeleted()
        Dim db As New DataBase()
        Assert.True(db.CheckandCreateDB(folder, False))
        Dim reportID As String = "R1"
        For Each row As String In {"'WEB01','Default Web Site'", "'WEB02','Intranet'"}
            ' Site Index holds the report ID "R1", so the report query matches both rows until a
            ' filter narrows it.
            Assert.True(db.DeleteRecordForTablesCommon("INSERT INTO tblGeneral ([Server name],[Web Site Name],[Site Index]) VALUES (" & row & ",'" & reportID & "')", folder & "\WebSiteData.mdb"))
        Next

        ' The filter is saved as the saved-filter dialog does it, through ADO recordsets.
        Dim connection As Object = Nothing
        ' The connection is returned through its argument.
        Assert.True(db.OpenADOConnection(connection, folder & "\SavedFilters.src"))
        ' The condition 1=2 opens an empty recordset that still carries the table's columns, ready
        ' for AddNew.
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
        ' The text 'tran' occurs in "Intranet" but not in "Default Web Site", so only WEB02 should
        ' survive the filter.
        conditions("Condition") = "[Web Site Name] contains 'tran'"
        conditions.Update()
        db.CloseADORecordSet(conditions)
        db.CloseADOConnection(connection)
        ' Loads the saved filter by name as the advanced filter for report R1 of type "0", with no
        ' quick-filter text.
        Assert.True(db.InsertFilterCondition(reportID, "0", False, True, "", "Intranet sites"))

        Dim reportQuery As String = "Select * from tblGeneral where [Site Index] = '" & reportID & "'"
        Dim query As String = reportQuery
        ' The final query is written into its fourth argument, starting from the unfiltered report
        ' query.
        Assert.True(db.GetFilterConditionforQuickFilterORAdvancedfilter(reportID, "0", reportQuery, query, False))
        Using form As New Form(), grid As New DataGridView()
            form.Controls.Add(grid)
            db.ReadRecord(query, grid, "WebSiteData.mdb")
            Assert.Equal(1, grid.Rows.Count)
            Assert.Equal("WEB02", grid.Rows(0).Cells("Server name").Value)
        End Using

        db.DeleteFilterCriteria("0", reportID)
        query = reportQuery
        ' Once the criteria are deleted, the query comes back unchanged.
        Assert.True(db.GetFilterConditionforQuickFilterORAdvancedfilter(reportID, "0", reportQuery, query, False))
        Assert.Equal(reportQuery, query)
    End Sub

    <Fact>
    Public Sub QuickFilterOnANumberFieldNarrowsTheReportQuery()
        Dim db As New DataBase()
        Assert.True(db.CheckandCreateDB(folder, False))
        For Each length As String In {"100", "1000", "2000"}
            Assert.True(db.DeleteRecordForTablesCommon("INSERT INTO tblASPLimitsSettings ([Site Index],[Queue Length]) VALUES ('R1'," & length & ")", folder & "\WebSiteData.mdb"))
        Next
        Dim reportQuery As String = "Select [Queue Length] from tblASPLimitsSettings where [Site Index] = 'R1'"

        ' The quick filter is saved as its Go button saves it, then read back for the report.
        Using form As New Form(), grid As New DataGridView()
            form.Controls.Add(grid)
            ' Worked cases for lengths 100, 1000 and 2000: "= 1000" keeps 1 row, "starts with
            ' '10'" keeps 100 and 1000, and "does not contain '00'" keeps none, since all three
            ' contain "00".
            For Each saved As (Condition As String, Rows As Integer) In {("[Queue Length] = 1000", 1), ("[Queue Length] starts with '10'", 2), ("[Queue Length] does not contain '00'", 0)}
                Assert.True(db.InsertFilterCondition("R1", "0", True, False, saved.Condition, ""))
                Dim query As String = reportQuery
                Assert.True(db.GetFilterConditionforQuickFilterORAdvancedfilter("R1", "0", reportQuery, query, False))
                Dim executed As Boolean
                db.ReadRecord(query, grid, "WebSiteData.mdb", False, executed)
                Assert.True(executed, query)
                ' The placeholder row is not counted, so the case with no matches counts 0 rather
                ' than 1.
                Assert.Equal(saved.Rows, grid.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not "No data available".Equals(r.Cells(0).Value)))
                ' Removes the condition after each case so that the next condition is not combined
                ' with it.
                db.DeleteFilterCriteria("0", "R1")
            Next
        End Using
        ' The report window's own copy of the condition text quotes its pattern alike.
        Assert.Equal("[Queue Length] like '10%'", New Pelvera.ARKIIS.SavedFilter().PrepareFilterConditionforNumeric("[Queue Length]", "starts with", "10"))
        ' A value that is no number gives no condition rather than SQL text of its own.
        Assert.Equal(String.Empty, db.PrepareFilterConditionforNumeric("[Queue Length]", "=", "1000 or 2000"))
        ' The report window's copy rejects the same non-numeric value, also returning an empty
        ' string.
        Assert.Equal(String.Empty, New Pelvera.ARKIIS.SavedFilter().PrepareFilterConditionforNumeric("[Queue Length]", "=", "1000 or 2000"))
    End Sub

End Class
