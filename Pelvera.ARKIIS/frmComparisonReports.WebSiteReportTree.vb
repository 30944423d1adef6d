' Builds the web-site report selection tree on the comparison-reports form from tblPowerReports in
' the Access database beside the application, and writes web-site report definitions into that
' table and tblPowerReportSettings. The tree builder runs a fixed chain of queries on one
' connection: the first creates the root node, and each later query adds nodes under keys that an
' earlier query created. One DataSet is shared by every query and reset between them, so each new
' result becomes its first table again. Both methods open the database through
' Common.DataBase.OpenConnection, write failures to ErrorLog and put the wait cursor back.
#Region "Import Namespaces"
Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging
Imports System.Reflection.MethodBase
Imports System.Security.Permissions
Imports Pelvera.Reporting
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement
#End Region

Partial Public Class frmComparisonReports
    Inherits System.Windows.Forms.Form
    Implements IComparer

#Region "FUNCTIONS FOR REPORTS USING TREEVIEW"

    ''' <summary>
    ''' Fills tvwReportSelection in three levels under the "WebSiteReports" root: the two
    ''' subcategory nodes, their top-tab nodes and their bottom-tab nodes. Each tab node's Tag holds
    ''' a Report ID. If an earlier query returns no row, the keyed lookup in a later step returns
    ''' Nothing and the call on it throws, which ends in the Catch with the tree only partly built.
    ''' </summary>
    Private Sub ShowWebSitePowerExportTreeview()
        Dim Top() As String = {"website", "virtual", "application pool", "websitesettings", "ASP.NETSettings"}
        Dim blnDataBaseFound As Boolean = False
        Dim cDataBase As DBSupport = New DBSupport
        Dim aDataBase As Object = Nothing
        Dim rowobject As Object
        Dim colobject As Object
        Dim DataBaseName As String
        Dim DataBasePath As String
        Dim aDataAdapter As OleDbDataAdapter
        Dim aPowerReportSettings As New Common.DataBase
        Dim aPowerReportValues As New DataSet
        Dim aPowerReportCommand As OleDbCommand

        Try
            Cursor.Current = Cursors.WaitCursor

            DataBaseName = "IISGlobalDatabase.mdb"

            ' TrimEnd guards against a doubled separator when the startup path already ends in a
            ' backslash.
            DataBasePath = Product.GetApplicationStartupPath.TrimEnd("\") + "\" + DataBaseName

            aPowerReportSettings.OpenConnection(aDataBase, DataBasePath)

            tvwReportSelection.Nodes.Clear()
            tvwReportSelection.ImageList = imgWebSiteReports

            ' GROUP BY with an equality filter returns at most one row, so at most one root node
            ' is added. That node's key, "WebSiteReports", is what every later step looks up.
            Dim strSQL As String = "Select [Report Category] from tblPowerReports where [Report Category] = 'Web Sites Reports' AND [Report Type] = '0' Group By [Report Category] ORDER BY [Report Category] DESC"
            aPowerReportCommand = New OleDbCommand(strSQL, aDataBase)
            aDataAdapter = New OleDbDataAdapter(aPowerReportCommand)

            aDataAdapter.Fill(aPowerReportValues)
            For Each rowobject In aPowerReportValues.Tables(0).Rows
                For Each colobject In aPowerReportValues.Tables(0).Columns
                    tvwReportSelection.Nodes.Add("WebSiteReports", rowobject(colobject), "websitereport", "websitereport")
                Next
            Next
            ' Reset drops the table and its schema, so the next Fill creates a new Tables(0) with
            ' its own columns.
            aPowerReportValues.Reset()
            aPowerReportCommand.Dispose()
            aDataAdapter.Dispose()

            strSQL = "Select [Report Subcategory] from tblPowerReports where [Report Subcategory] = 'Web Site Settings' AND [Report Type] = '0' GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"
            aPowerReportCommand = New OleDbCommand(strSQL, aDataBase)
            aDataAdapter = New OleDbDataAdapter(aPowerReportCommand)
            aDataAdapter.Fill(aPowerReportValues)
            For Each rowobject In aPowerReportValues.Tables(0).Rows
                For Each colobject In aPowerReportValues.Tables(0).Columns
                    ' The column loop exits after its first pass, so each row adds a single node.
                    tvwReportSelection.Nodes("WebSiteReports").Nodes.Add("WebSiteSettings", rowobject(colobject), "Uncheck", "Uncheck")
                    Exit For
                Next
            Next
            aPowerReportValues.Reset()
            aPowerReportCommand.Dispose()
            aDataAdapter.Dispose()

            strSQL = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'Web Site Settings' AND [Report Category]= 'Web Sites Reports' AND [Report Type] = '0'"
            aPowerReportCommand = New OleDbCommand(strSQL, aDataBase)
            aDataAdapter = New OleDbDataAdapter(aPowerReportCommand)
            ' Filling into a table named "Tables(0)" on the just-reset DataSet makes it the only
            ' table, so index 0 below reaches it.
            aDataAdapter.Fill(aPowerReportValues, "Tables(0)")
            For Each rowobject In aPowerReportValues.Tables(0).Rows
                For Each colobject In aPowerReportValues.Tables(0).Columns
                    ' Several rows can share a top tab, and only the first one creates a node. For
                    ' example, with rows (1,"A","X"), (2,"A","Y") and (3,"B",""), row 1 adds node
                    ' A with Tag 1, row 2 is skipped here, and row 3 adds node B with Tag 3.
                    If tvwReportSelection.Nodes("WebSiteReports").Nodes("WebSiteSettings").Nodes.ContainsKey(rowobject(1).ToString) Then Exit For
                    tvwReportSelection.Nodes("WebSiteReports").Nodes("WebSiteSettings").Nodes.Add(rowobject(1), rowobject(1), "Uncheck", "Uncheck").Tag = rowobject(0)
                    ' A row with an empty bottom tab keeps its top-tab node as a leaf, like node B
                    ' in the example.
                    If (rowobject(2) = String.Empty) Then Exit For
                    ' The sub-query matches every row with this top tab, including the row that
                    ' created the node. In the example, A receives the children X (Tag 1) and Y
                    ' (Tag 2).
                    strSQL = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'Web Site Settings' AND [Report Category]= 'Web Sites Reports' AND [Report Type] = '0' AND [Report Top Tab]= " + aPowerReportSettings.Quotes(rowobject(1))
                    aPowerReportCommand = New OleDbCommand(strSQL, aDataBase)
                    aDataAdapter = New OleDbDataAdapter(aPowerReportCommand)
                    aDataAdapter.Fill(aPowerReportValues, "Bottom Tab")
                    For Each subrowobject In aPowerReportValues.Tables("Bottom Tab").Rows
                        For Each subcolobject In aPowerReportValues.Tables("Bottom Tab").Columns
                            tvwReportSelection.Nodes("WebSiteReports").Nodes("WebSiteSettings").Nodes(rowobject(1)).Nodes.Add(subrowobject(1), subrowobject(1), "Uncheck", "Uncheck").Tag = subrowobject(0)
                            Exit For
                        Next
                    Next
                    ' Resetting only the "Bottom Tab" table lets the next top tab refill it from
                    ' scratch without touching the outer result being iterated.
                    aPowerReportValues.Tables("Bottom Tab").Reset()
                    ' Leaves the column loop so each outer row is handled once.
                    Exit For
                Next
            Next
            aPowerReportValues.Reset()
            aPowerReportCommand.Dispose()
            aDataAdapter.Dispose()

            strSQL = "Select [Report Subcategory] from tblPowerReports where [Report Subcategory] = 'ASP.NET Settings' AND [Report Type] = '0' GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"
            aPowerReportCommand = New OleDbCommand(strSQL, aDataBase)
            aDataAdapter = New OleDbDataAdapter(aPowerReportCommand)
            aDataAdapter.Fill(aPowerReportValues)
            For Each rowobject In aPowerReportValues.Tables(0).Rows
                For Each colobject In aPowerReportValues.Tables(0).Columns
                    tvwReportSelection.Nodes("WebSiteReports").Nodes.Add("ASPdotNetSettings", rowobject(colobject), "Uncheck", "Uncheck")
                    Exit For
                Next
            Next
            aPowerReportValues.Reset()
            aPowerReportCommand.Dispose()
            aDataAdapter.Dispose()

            strSQL = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'ASP.NET Settings' AND [Report Category]= 'Web Sites Reports' AND [Report Type] = '0'"
            aPowerReportCommand = New OleDbCommand(strSQL, aDataBase)
            aDataAdapter = New OleDbDataAdapter(aPowerReportCommand)
            aDataAdapter.Fill(aPowerReportValues, "Tables(0)")
            For Each rowobject In aPowerReportValues.Tables(0).Rows
                For Each colobject In aPowerReportValues.Tables(0).Columns
                    If tvwReportSelection.Nodes("WebSiteReports").Nodes("ASPdotNetSettings").Nodes.ContainsKey(rowobject(1).ToString) Then Exit For
                    tvwReportSelection.Nodes("WebSiteReports").Nodes("ASPdotNetSettings").Nodes.Add(rowobject(1), rowobject(1), "Uncheck", "Uncheck").Tag = rowobject(0)
                    If (rowobject(2) = String.Empty) Then Exit For
                    strSQL = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'ASP.NET Settings' AND [Report Category]= 'Web Sites Reports' AND [Report Type] = '0' AND [Report Top Tab]= " + aPowerReportSettings.Quotes(rowobject(1))
                    aPowerReportCommand = New OleDbCommand(strSQL, aDataBase)
                    aDataAdapter = New OleDbDataAdapter(aPowerReportCommand)
                    aDataAdapter.Fill(aPowerReportValues, "Bottom Tab")
                    For Each subrowobject In aPowerReportValues.Tables("Bottom Tab").Rows
                        For Each subcolobject In aPowerReportValues.Tables("Bottom Tab").Columns
                            tvwReportSelection.Nodes("WebSiteReports").Nodes("ASPdotNetSettings").Nodes(rowobject(1)).Nodes.Add(subrowobject(1), subrowobject(1), "Uncheck", "Uncheck").Tag = subrowobject(0)
                            Exit For
                        Next
                    Next
                    aPowerReportValues.Tables("Bottom Tab").Reset()
                    Exit For
                Next
            Next
            aPowerReportValues.Reset()
            aPowerReportCommand.Dispose()
            aDataAdapter.Dispose()

            ' Only the root is expanded, so the subcategory nodes show while their tab nodes stay
            ' collapsed.
            tvwReportSelection.Nodes("WebSiteReports").Expand()
            IsblnExpandActivatedforReports = False

            CloseConnection(aDataBase)
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ' Errors are only logged and the method returns normally, leaving whatever nodes were
            ' added before the failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", GetCurrentMethod.Name, ex.Message)
            CloseConnection(aDataBase)
            Cursor.Current = Cursors.Default
        Finally
            aPowerReportSettings = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one row per index into tblPowerReports and a matching row into
    ''' tblPowerReportSettings. The row count comes from cDBSupport.WebSiteTopTab rather than from
    ''' the arguments. If WebSiteTopTab has 5 elements, UBound is 4, so each loop runs 5 times and
    ''' makes 10 inserts in all. Every argument array must therefore have at least that many
    ''' elements, or the indexing throws and the Catch rolls back.
    ''' </summary>
    Private Sub InsertValues(ByVal reportType() As String, ByVal reportID() As String, ByVal reportCategory() As String, ByVal reportSubCategory() As String, ByVal reportTopTab() As String, ByVal reportBottomTab() As String, ByVal reportFields() As String, ByVal reportDescription() As String, ByVal reportTable() As String)
        Dim aDataAdapter As New OleDbDataAdapter
        Dim aDataBase As Object = Nothing
        Dim aTransaction As Object = Nothing
        Dim aPowerReportSettings As New Common.DataBase
        Dim cDBSupport As DBSupport = New DBSupport
        Dim count As Integer
        Dim strServerName As String
        Dim DataBasePath As String
        Try
            Cursor.Current = Cursors.WaitCursor
            strServerName = "IISGlobalDatabase.mdb"
            DataBasePath = Product.GetApplicationStartupPath.TrimEnd("\") + "\" + strServerName
            aPowerReportSettings.OpenConnection(aDataBase, DataBasePath)
            ' The same transaction object is passed to every command below, and OLE DB requires
            ' this while a transaction is open on the connection.
            aTransaction = aDataBase.BeginTransaction()
            ' Insert values into tblPowerReports for WebSites reports only
            For count = 0 To UBound(cDBSupport.WebSiteTopTab)
                ' A new command is built on each pass, so parameters from the previous row never
                ' accumulate.
                aDataAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblPowerReports]( [Report Type],[Report ID],[Report Category],[Report SubCategory],[Report Top Tab],[Report Bottom Tab],[Report Description]) VALUES (?,?,?,?,?,?,?)", aDataBase, aTransaction)
                ' OLE DB binds "?" markers by position, not by name, so the Add calls must follow
                ' the column order in the INSERT text.
                aDataAdapter.InsertCommand.Parameters.Add("@Report Type", OleDbType.VarChar, 1024, "Report Type").Value = reportType(count)
                aDataAdapter.InsertCommand.Parameters.Add("@Report ID", OleDbType.VarChar, 1024, "Report ID").Value = reportID(count)
                aDataAdapter.InsertCommand.Parameters.Add("@Report Category", OleDbType.VarChar, 1024, "Report Category").Value = reportCategory(count)
                aDataAdapter.InsertCommand.Parameters.Add("@Report SubCategory", OleDbType.VarChar, 1024, "Report SubCategory").Value = reportSubCategory(count)
                aDataAdapter.InsertCommand.Parameters.Add("@Report Top Tab", OleDbType.VarChar, 1024, "Report Top Tab").Value = reportTopTab(count)
                aDataAdapter.InsertCommand.Parameters.Add("@Report Bottom Tab", OleDbType.VarChar, 1024, "Report Bottom Tab").Value = reportBottomTab(count)
                ' reportDescription is written only to tblPowerReports, while reportFields and
                ' reportTable go only to tblPowerReportSettings.
                aDataAdapter.InsertCommand.Parameters.Add("@Report Description", OleDbType.VarChar, 1024, "Report Description").Value = reportDescription(count)
                ' The rows of both tables are one transaction: a failure part way writes none.
                aDataAdapter.InsertCommand.ExecuteNonQuery()
            Next count

            ' Insert values into tblPowerReportSettings for WebSites reports only
            For count = 0 To UBound(cDBSupport.WebSiteTopTab)
                ' This second loop uses the same indices, so row i in both tables shares its type,
                ' ID and tab values.
                aDataAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblPowerReportSettings]([Report Type],[Report ID],[Report Top Tab],[Report Bottom Tab],[Report Fields],[Report Table]) VALUES (?,?,?,?,?,?)", aDataBase, aTransaction)
                aDataAdapter.InsertCommand.Parameters.Add("@Report Type", OleDbType.VarChar, 1024, "Report Type").Value = reportType(count)
                aDataAdapter.InsertCommand.Parameters.Add("@Report ID", OleDbType.VarChar, 1024, "Report ID").Value = reportID(count)
                aDataAdapter.InsertCommand.Parameters.Add("@Report Top Tab", OleDbType.VarChar, 1024, "Report Top Tab").Value = reportTopTab(count)
                aDataAdapter.InsertCommand.Parameters.Add("@Report Bottom Tab", OleDbType.VarChar, 1024, "Report Bottom Tab").Value = reportBottomTab(count)
                aDataAdapter.InsertCommand.Parameters.Add("@Report Fields", OleDbType.VarChar, 1024, "Report Fields").Value = reportFields(count)
                aDataAdapter.InsertCommand.Parameters.Add("@Report Table", OleDbType.VarChar, 1024, "Report Table").Value = reportTable(count)
                aDataAdapter.InsertCommand.ExecuteNonQuery()
            Next count
            aTransaction.Commit()
            ' Clearing the reference after Commit means a failure in CloseConnection reaches the
            ' Catch without a Rollback on an already committed transaction.
            aTransaction = Nothing
            aPowerReportSettings.CloseConnection(aDataBase)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", GetCurrentMethod.Name + "-Insert Values", ex.Message)
            ' The Nothing checks cover failures that happen before the connection opened or before
            ' the transaction began.
            If (Not aTransaction Is Nothing) Then aTransaction.Rollback()
            If (Not aDataBase Is Nothing) Then aPowerReportSettings.CloseConnection(aDataBase)
            Cursor.Current = Cursors.Default
        Finally
            If (Not aDataAdapter Is Nothing) Then
                aDataAdapter.Dispose()
                aDataAdapter = Nothing
            End If
            aPowerReportSettings = Nothing
            cDBSupport = Nothing
            ' The cursor is also reset here because the success path never resets it.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

End Class
