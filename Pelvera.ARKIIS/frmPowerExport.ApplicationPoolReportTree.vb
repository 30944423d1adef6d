' Builds the Application Pools branch of the power-export report tree from tblPowerReports in
' IISGlobalDatabase.mdb. Three queries run in turn on one OleDb connection: one for the category
' root node, one for a child node per report top tab, and, for each top tab, one for its
' bottom-tab grandchildren. Each node's image index is its report ID's offset from the first
' top-tab report ID, and its Tag holds that report ID. CheckTopTabAdded carries the last top tab
' whose bottom tabs were added from one row to the next.
Option Strict Off
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Management
Imports Microsoft.VisualBasic
Imports System.Data.DataTable
Imports Pelvera.Office
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement

Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

#Region "Private Methods"

#Region "Fill Report Options"

    Private Sub ShowApplicationPoolPowerExportTreeview()
        Dim strSQLquery As String
        Dim firstReportID As String = String.Empty
        Dim dsReports As New System.Data.DataSet
        Dim cmdReports As System.Data.OleDb.OleDbCommand
        Dim adpReports As System.Data.OleDb.OleDbDataAdapter
        Dim varColumns, varRows, varSubRows, varSubColumns As Object
        Dim cnnDBConnection As Object = Nothing
        Dim ObjDb As New DataBase
        Dim ParentNodes() As String = New String() {"website", "virtual", "application pool", "websitesettings", "ASP.NETSettings"}
        Dim ExpandNode As Boolean = False


        Try

            Cursor.Current = Cursors.WaitCursor
            Dim strDBName As String = "IISGlobalDatabase.mdb"
            ' TrimEnd plus a single backslash gives a valid path whether or not the startup path
            ' ends in a backslash.
            Dim strDBPath As String = Product.GetApplicationStartupPath().TrimEnd("\") + "\" + strDBName
            ObjDb.OpenConnection(cnnDBConnection, strDBPath)
            ' Clearing first means repeated calls rebuild the tree instead of adding duplicate
            ' nodes.
            tvwReports.Nodes.Clear()
            tvwReports.ImageList = imgApplicationPoolReports
            ''We taking the ApplicationPoolreports.Report Subcategory is the Table and that is add to the treeview as o Parent node.
            strSQLquery = "Select [Report Category] from tblPowerReports where [Report Category] = 'Application Pools Reports' AND [Report Type] = '0' Group By [Report Category] ORDER BY [Report Category] DESC"
            cmdReports = New System.Data.OleDb.OleDbCommand(strSQLquery, cnnDBConnection)
            adpReports = New System.Data.OleDb.OleDbDataAdapter(cmdReports)
            adpReports.Fill(dsReports)
            ' Group By yields at most one row with one column, so the root keyed
            ' "ApplicationPoolReports" is added at most once. If no row comes back, no root
            ' exists, the later key lookups throw, and control ends in the Catch block.
            For Each varRows In dsReports.Tables(0).Rows
                For Each varColumns In dsReports.Tables(0).Columns
                    tvwReports.Nodes.Add("ApplicationPoolReports", varRows(varColumns), 8, 8)
                Next
            Next

            '' Retrive the Subcategory report Name from query.

            dsReports.Reset()
            ' Reset empties the dataset, so the next Fill's table is again Tables(0).
            cmdReports.Dispose()
            adpReports.Dispose()
            '' This Query is split the under the Parent Node as a Subnodes.
            strSQLquery = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'Application Pools Reports' AND [Report Category]= 'Application Pools Reports' AND [Report Type] = '0'"
            cmdReports = New System.Data.OleDb.OleDbCommand(strSQLquery, cnnDBConnection)
            adpReports = New System.Data.OleDb.OleDbDataAdapter(cmdReports)
            adpReports.Fill(dsReports, "Tables(0)")

            For Each varRows In dsReports.Tables(0).Rows
                ' Exit For below ends this loop after its first pass, so the body runs once per
                ' row and reads columns by fixed index.
                For Each varColumns In dsReports.Tables(0).Columns
                    ' Skips a row whose top tab matches the last top tab whose bottom tabs were
                    ' added, because the sub-query already added all of them.
                    If varRows(1).ToString() <> CheckTopTabAdded.ToString() Then
                        If firstReportID = String.Empty Then
                            firstReportID = varRows(0)
                        End If
                        ' For example, if the first top-tab ID is 40, that report gets image 0 and
                        ' report 43 gets image 3.
                        tvwReports.Nodes("ApplicationPoolReports").Nodes.Add(varRows(1), varRows(1), CInt(varRows(0) - CInt(firstReportID)), CInt(varRows(0) - CInt(firstReportID))).Tag = varRows(0)
                        If varRows(2).ToString() = String.Empty Then
                            ' With no bottom tab, the sub-query is skipped and CheckTopTabAdded is
                            ' left unchanged.
                            GoTo GetNextTopTab
                        End If


                        ''Retrive the Subcategory report Name from query.
                        strSQLquery = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'Application Pools Reports' AND [Report Category]= 'Application Pools Reports' AND [Report Type] = '0' AND [Report Top Tab]= " & ObjDb.Quotes(varRows(1))

                        cmdReports = New System.Data.OleDb.OleDbCommand(strSQLquery, cnnDBConnection)
                        adpReports = New System.Data.OleDb.OleDbDataAdapter(cmdReports)
                        adpReports.Fill(dsReports, "Bottom Tab")


                        For Each varSubRows In dsReports.Tables("Bottom Tab").Rows
                            For Each varSubColumns In dsReports.Tables("Bottom Tab").Columns
                                ' Bottom-tab nodes are keyed and labelled by their text and hang
                                ' under the top-tab node found by its key.
                                tvwReports.Nodes("ApplicationPoolReports").Nodes.Item(varRows(1)).Nodes.Add(varSubRows(1), varSubRows(1), CInt(varSubRows(0) - CInt(firstReportID)), CInt(varSubRows(0) - CInt(firstReportID))).Tag = varSubRows(0)
                                CheckTopTabAdded = varRows(1)
                                ' Leaving after the first column adds one grandchild per sub-row.
                                GoTo GoToParent
                            Next varSubColumns
GoToParent:

                        Next varSubRows
                        ' DataTable.Reset drops the rows and columns, so the next top tab's Fill
                        ' does not append to this one's rows.
                        dsReports.Tables("Bottom Tab").Reset()
                    End If
                    Exit For
                Next varColumns
GetNextTopTab:
            Next varRows

            dsReports.Reset()
            cmdReports.Dispose()
            adpReports.Dispose()

            tvwReports.Nodes("ApplicationPoolReports").Expand()

            CloseConnection(cnnDBConnection)
            Cursor.Current = Cursors.Default


        Catch ex As Exception
            ' On any failure, the form and method name are logged with the message, and the
            ' connection and cursor are restored as on success.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            CloseConnection(cnnDBConnection)
            Cursor.Current = Cursors.Default

        End Try
    End Sub
#End Region

#End Region

#Region "Variable Declaration"

#End Region

End Class
