' Builds the Virtual Directories Reports branch of the report tree from tblPowerReports in the
' Access database that sits beside the application. One OleDb connection and one DataSet serve a
' chain of queries: the root category, then the Web Site Settings subcategory and its tabs, then
' the ASP.NET Settings subcategory and its tabs. The DataSet is reset between queries so that each
' result is read as Tables(0). Nodes are found again by the string keys given when they were
' added. The form-level CheckTopTabAdded field carries the last top tab that received children, so
' later rows for that tab are skipped.
Imports Pelvera.ARKIIS.Common
Imports System.Security.Cryptography
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports Pelvera.Office.Application.Logging
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.Web.Administration

Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

#Region "Variable declaration"
#End Region

#Region "Treeview function"
    ''' <summary>
    ''' Rebuilds tvwReports on each call; a report node's icon index is its Report ID minus the
    ''' first Web Site Settings Report ID.
    ''' </summary>
    Private Sub ShowVirtualPowerExportTreeview()

        Dim Report_SubCategoryTypeArray(4) As String
        Dim ReportTypeArray As String
        Dim Fields As String
        Dim Condition As Boolean
        Dim objComm As OleDbCommand
        Dim firstReportID As String
        Dim Database As Common.DataBase = New Common.DataBase
        Dim iCount As Integer
        Dim oDs As DataSet = New DataSet
        Dim iCount1 As Integer
        Dim VirtualPowerExportConnection As Object = Nothing
        Dim objDa As OleDbDataAdapter
        Dim iSubIndex As Integer
        Dim RowValue As Object
        Dim ColumnValue As Object
        Dim RowValue1 As Object
        Dim ColumnValue1 As Object
        Dim SelectCommand As String
        Dim tvwNode As String
        Dim NewNode As TreeNode
        Dim ClickedNode As TreeNode
        Dim DatabaseName As String
        Dim strDataSource As String

        Report_SubCategoryTypeArray(0) = "website"
        Report_SubCategoryTypeArray(1) = "virtual"
        Report_SubCategoryTypeArray(2) = "application pool"
        Report_SubCategoryTypeArray(3) = "websitesettings"
        Report_SubCategoryTypeArray(4) = "ASP.NETSettings"

        firstReportID = String.Empty
        Condition = False
        Try

            Cursor.Current = Cursors.WaitCursor
            DatabaseName = "IISGlobalDatabase.mdb"
            ' Trimming any trailing backslash before appending one avoids a doubled separator when
            ' the startup path already ends with one.
            strDataSource = Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath().TrimEnd("\"c) & "\" & DatabaseName
            Database.OpenConnection(VirtualPowerExportConnection, strDataSource)
            ' Clearing first keeps repeated calls from duplicating nodes; the fixed image indexes
            ' used below (61, 45, 46) refer to the image list assigned here.
            tvwReports.Nodes.Clear()
            tvwReports.ImageList = imgVirtualDirectoryReports
            SelectCommand = "Select [Report Category] from tblPowerReports where [Report Category] = 'Virtual Directories Reports' AND [Report Type] = '0' Group By [Report Category] ORDER BY [Report Category] DESC"

            objComm = New OleDbCommand(SelectCommand, VirtualPowerExportConnection)
            objDa = New OleDbDataAdapter(objComm)
            objDa.Fill(oDs)
            For Each RowValue In oDs.Tables(0).Rows
                For Each ColumnValue In oDs.Tables(0).Columns
                    ' Every later step looks the root up by the key VirtualDirectoriesReports; if
                    ' this query returns no row, that lookup gives Nothing, the next Nodes access
                    ' throws, and the Catch block logs it.
                    tvwReports.Nodes.Add("VirtualDirectoriesReports", RowValue(ColumnValue), 61, 61)
                Next
            Next

            ' Reset drops the previous result table so the next Fill lands in Tables(0) again.
            oDs.Reset()
            objComm.Dispose()
            objDa.Dispose()
            SelectCommand = "Select [Report Subcategory] from tblPowerReports where [Report Category] = 'Virtual Directories Reports' AND [Report Subcategory] = 'Web Site Settings' AND [Report Type] = '0' GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"


            objComm = New OleDbCommand(SelectCommand, VirtualPowerExportConnection)
            objDa = New OleDbDataAdapter(objComm)
            objDa.Fill(oDs)
            For Each RowValue In oDs.Tables(0).Rows
                For Each ColumnValue In oDs.Tables(0).Columns
                    tvwReports.Nodes("VirtualDirectoriesReports").Nodes.Add("WebSiteSettings", RowValue(ColumnValue), 45, 45)
                    ' Exit For makes the column loop a single pass, so one node is added per row;
                    ' the same pattern repeats in the loops below.
                    Exit For
                Next
            Next

            oDs.Reset()
            objComm.Dispose()
            objDa.Dispose()

            SelectCommand = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'Web Site Settings' AND [Report Category]= 'Virtual Directories Reports' AND [Report Type] = '0'"
            objComm = New OleDbCommand(SelectCommand, VirtualPowerExportConnection)
            objDa = New OleDbDataAdapter(objComm)
            ' The result table is literally named "Tables(0)"; after the Reset it is the only
            ' table, so index 0 reaches it.
            objDa.Fill(oDs, "Tables(0)")

            For Each RowValue In oDs.Tables(0).Rows
                For Each ColumnValue In oDs.Tables(0).Columns

                    ' The outer query returns one row per bottom tab, each repeating its top tab.
                    ' Example: rows (10, General, A), (11, General, B), (12, Security, empty) add
                    ' General with children A and B, skip row 11 because CheckTopTabAdded is
                    ' General, then add Security with no children.
                    If RowValue(1).ToString() = CheckTopTabAdded.ToString() Then
                        Exit For
                    End If
                    ' firstReportID keeps the first row's Report ID as the base for icon offsets. The
                    ' ASP.NET section reuses it, so this section must run first and return at
                    ' least one row.
                    If firstReportID = String.Empty Then
                        firstReportID = RowValue(0)
                    End If
                    ' Key and text are both the top tab name, so the child step below can find
                    ' this node by key. With firstReportID 10, report 12 gets image 2.
                    NewNode = tvwReports.Nodes("VirtualDirectoriesReports").Nodes("WebSiteSettings").Nodes.Add(RowValue(1), RowValue(1), CInt(RowValue(0) - CInt(firstReportID)), CInt(RowValue(0) - CInt(firstReportID)))
                    NewNode.Tag = RowValue(0)

                    ' A top tab with an empty Bottom Tab gets no children and leaves
                    ' CheckTopTabAdded unchanged.
                    If RowValue(2) = String.Empty Then
                        Exit For
                    End If

                    ' Fetches every bottom tab under this top tab, including the current row's, so
                    ' one pass adds all of its children.
                    SelectCommand = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'Web Site Settings' AND [Report Category]= 'Virtual Directories Reports' AND [Report Type] = '0' AND [Report Top Tab]= " & Database.Quotes(RowValue(1))
                    objComm = New OleDbCommand(SelectCommand, VirtualPowerExportConnection)
                    objDa = New OleDbDataAdapter(objComm)
                    objDa.Fill(oDs, "Bottom Tab")
                    For Each RowValue1 In oDs.Tables("Bottom Tab").Rows
                        For Each ColumnValue1 In oDs.Tables("Bottom Tab").Columns


                            tvwReports.Nodes("VirtualDirectoriesReports").Nodes("WebSiteSettings").Nodes.Item(RowValue(1)).Nodes.Add(RowValue1(1), RowValue1(1), CInt(RowValue1(0) - CInt(firstReportID)), CInt(RowValue1(0) - CInt(firstReportID))).Tag = RowValue1(0)
                            ' Set inside the child loop, so it changes only when at least one
                            ' child was added.
                            CheckTopTabAdded = RowValue(1)
                            Exit For
                        Next
                    Next
                    ' Clearing the table keeps its name in the DataSet for the next top tab's
                    ' Fill, which refills it with fresh columns and rows.
                    oDs.Tables("Bottom Tab").Reset()

                    Exit For
                Next

            Next
            ' Removes both tables so that the next query's result is Tables(0) again.
            oDs.Reset()
            objComm.Dispose()
            objDa.Dispose()

            SelectCommand = "Select [Report Subcategory] from tblPowerReports where [Report Category] = 'Virtual Directories Reports' AND [Report Subcategory] = 'ASP.NET Settings' AND [Report Type] = '0' GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"


            objComm = New OleDbCommand(SelectCommand, VirtualPowerExportConnection)
            objDa = New OleDbDataAdapter(objComm)
            objDa.Fill(oDs)
            For Each RowValue In oDs.Tables(0).Rows
                For Each ColumnValue In oDs.Tables(0).Columns
                    ' Keyed ASPdotNetSettings for the tab lookups below.
                    tvwReports.Nodes("VirtualDirectoriesReports").Nodes.Add("ASPdotNetSettings", RowValue(ColumnValue), 46, 46)
                    Exit For
                Next
            Next

            oDs.Reset()
            objComm.Dispose()
            objDa.Dispose()

            SelectCommand = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'ASP.NET Settings' AND [Report Category]= 'Virtual Directories Reports' AND [Report Type] = '0'"
            objComm = New OleDbCommand(SelectCommand, VirtualPowerExportConnection)
            objDa = New OleDbDataAdapter(objComm)
            objDa.Fill(oDs, "Tables(0)")

            For Each RowValue In oDs.Tables(0).Rows
                For Each ColumnValue In oDs.Tables(0).Columns

                    ' CheckTopTabAdded is not cleared between sections, so the first comparison
                    ' here uses the name left by the Web Site Settings loop.
                    If RowValue(1).ToString() = CheckTopTabAdded.ToString() Then
                        Exit For
                    End If

                    ' With firstReportID 10, ASP.NET report 25 gets image 15.
                    NewNode = tvwReports.Nodes("VirtualDirectoriesReports").Nodes("ASPdotNetSettings").Nodes.Add(RowValue(1), RowValue(1), CInt(RowValue(0) - CInt(firstReportID)), CInt(RowValue(0) - CInt(firstReportID)))
                    NewNode.Tag = RowValue(0)

                    If RowValue(2) = String.Empty Then
                        Exit For
                    End If

                    SelectCommand = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'ASP.NET Settings' AND [Report Category]= 'Virtual Directories Reports' AND [Report Type] = '0' AND [Report Top Tab]= " & Database.Quotes(RowValue(1))
                    objComm = New OleDbCommand(SelectCommand, VirtualPowerExportConnection)
                    objDa = New OleDbDataAdapter(objComm)
                    objDa.Fill(oDs, "Bottom Tab")
                    For Each RowValue1 In oDs.Tables("Bottom Tab").Rows
                        For Each ColumnValue1 In oDs.Tables("Bottom Tab").Columns

                            tvwReports.Nodes("VirtualDirectoriesReports").Nodes("ASPdotNetSettings").Nodes.Item(RowValue(1)).Nodes.Add(RowValue1(1), RowValue1(1), CInt(RowValue1(0) - CInt(firstReportID)), CInt(RowValue1(0) - CInt(firstReportID))).Tag = RowValue1(0)
                            CheckTopTabAdded = RowValue(1)
                            Exit For
                        Next
                    Next
                    oDs.Tables("Bottom Tab").Reset()

                    Exit For
                Next

            Next
            oDs.Reset()
            objComm.Dispose()
            objDa.Dispose()

            ' Only the root is expanded; the two subcategory nodes stay collapsed.
            tvwReports.Nodes("VirtualDirectoriesReports").Expand()

            Cursor.Current = Cursors.Default
        Catch exp As Exception
            ' The error is logged and not rethrown, so the caller keeps whatever part of the tree
            ' was built before the failure.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", MethodInfo.GetCurrentMethod.Name, exp.Message)
            Cursor.Current = Cursors.Default
        Finally
            ' Runs on success and on failure, so the connection is closed even when a query or a
            ' node lookup throws.
            CloseConnection(VirtualPowerExportConnection)
        End Try

    End Sub

#End Region

End Class
