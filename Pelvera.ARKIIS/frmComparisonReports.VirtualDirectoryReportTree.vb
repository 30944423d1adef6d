' Builds the virtual-directory branch of the comparison reports tree from tblPowerReports in
' IISGlobalDatabase.mdb, which sits in the application startup folder.
' ShowVirtualDirectoryTreeview runs its queries in a fixed order on one OleDb connection and one
' shared DataSet. It adds the category root first. Then, for Web Site Settings and then for
' ASP.NET Settings, it adds the subcategory node and the top-tab and bottom-tab nodes beneath it.
' Each later step finds its parent by a key an earlier step added, so the steps must keep their
' order. Top-tab and bottom-tab nodes carry their Report ID in Tag.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Win32
Imports System.IO.Directory
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Math
Imports System.ComponentModel
Imports System.Linq
Imports System.Windows.Forms.VisualStyles
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.UIManagement
Imports Pelvera.ARKIIS.UIManagement.IIS7
Imports System.Collections
Imports System.Collections.Generic
Partial Public Class frmComparisonReports
    Inherits System.Windows.Forms.Form
    Implements IComparer

    Private Sub ShowVirtualDirectoryTreeview(ByVal tvwVirCommon As TreeView)
        Dim objDATASET As DataSet = New DataSet()
        Dim objOLEDBAdapter As OleDbDataAdapter
        Dim objOLEDBCommand As OleDbCommand
        Dim objSQLQuery As String
        Dim drToptab As Object
        Dim drBottomtab As Object
        Dim dcToptab As Object
        Dim dcBottomtab As Object
        Dim objConn As Object = Nothing
        Dim bottomTopName As String = String.Empty
        Dim IISGlobalDB As DataBase = New DataBase
        Dim strTopVir() As String = {"website", "virtual", "application pool", "websitesettings", "ASP.NETSettings"}
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim strDBPath As String = "IISGlobalDatabase.mdb"
            ' TrimEnd followed by appending a backslash gives exactly one separator before the
            ' file name, whether or not the startup path already ends in a backslash.
            Dim strDBPathFull As String = Product.GetApplicationStartupPath.TrimEnd("\") + "\" + strDBPath
            IISGlobalDB.OpenConnection(objConn, strDBPathFull)
            tvwVirCommon.Nodes.Clear()
            ' The image keys used below, "virtual directory" and "Uncheck", are looked up in this
            ' image list.
            tvwVirCommon.ImageList = imgWebSiteReports
            'TopTab
            objSQLQuery = "Select [Report Category] from tblPowerReports where [Report Category] = 'Virtual Directories Reports' AND [Report Type] = '0'" & _
                              " Group By [Report Category] ORDER BY [Report Category] DESC"

            objOLEDBCommand = New OleDbCommand(objSQLQuery, objConn)
            objOLEDBAdapter = New OleDbDataAdapter(objOLEDBCommand)
            objOLEDBAdapter.Fill(objDATASET) 'fill the DataSet with the DataAdapter

            For Each drToptab In objDATASET.Tables(0).Rows
                For Each dcToptab In objDATASET.Tables(0).Columns
                    ' GROUP BY leaves at most one row and the query selects one column, so this
                    ' adds a single root keyed "VirtualDirectoriesReports", whose text is the
                    ' category value read from the database.
                    tvwVirCommon.Nodes.Add(key:="VirtualDirectoriesReports", Text:=drToptab(dcToptab), ImageKey:="virtual directory", SelectedImageKey:="virtual directory")

                Next
            Next
            ' Reset drops the table so the next Fill starts a fresh Tables(0). Without it, the
            ' next query's rows would be appended to the same default table, and Tables(0) would
            ' still hold the category row.
            objDATASET.Reset()
            objOLEDBCommand.Dispose()
            objOLEDBAdapter.Dispose()

            'SubCategory
            ' Category added bottom tab for webserver
            objSQLQuery = "Select [Report Subcategory] from tblPowerReports where [Report Category] = 'Virtual Directories Reports' AND [Report Subcategory] = 'Web Site Settings' AND [Report Type] = '0'" & _
                               " GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"

            objOLEDBCommand = New OleDbCommand(objSQLQuery, objConn)

            objOLEDBAdapter = New OleDbDataAdapter(objOLEDBCommand)
            objOLEDBAdapter.Fill(objDATASET)
            For Each drToptab In objDATASET.Tables(0).Rows
                For Each dcToptab In objDATASET.Tables(0).Columns

                    ' If the category query returned no row, Nodes("VirtualDirectoriesReports") is
                    ' Nothing here. The resulting exception goes to the Catch block, and the tree
                    ' is left with only what was already added.
                    tvwVirCommon.Nodes("VirtualDirectoriesReports").Nodes.Add(key:="WebSiteSettings", Text:=drToptab(dcToptab), SelectedImageKey:="Uncheck", imageKey:="Uncheck")
                    Exit For
                Next
            Next
            objDATASET.Reset()
            objOLEDBCommand.Dispose()
            objOLEDBAdapter.Dispose()


            'fetching bottom tab 
            objSQLQuery = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'Web Site Settings' AND [Report Category]= 'Virtual Directories Reports' AND [Report Type] = '0'"
            objOLEDBCommand = New OleDbCommand(objSQLQuery, objConn)
            objOLEDBAdapter = New OleDbDataAdapter(objOLEDBCommand)
            ' "Tables(0)" is a literal table name. After the Reset it is the dataset's only table,
            ' so the Tables(0) index below reaches it.
            objOLEDBAdapter.Fill(objDATASET, "Tables(0)")
            For Each drToptab In objDATASET.Tables(0).Rows
                ' Every path through this column loop ends in Exit For, so the body runs once per
                ' row. Columns are then read by index: 0 is Report ID, 1 is Top Tab, 2 is Bottom
                ' Tab.
                For Each dcToptab In objDATASET.Tables(0).Columns
                    ' The query returns one row per bottom tab, so a top tab can repeat. A row is
                    ' skipped when its top tab is already in the tree, wherever its rows come.
                    If tvwVirCommon.Nodes("VirtualDirectoriesReports").Nodes("WebSiteSettings").Nodes.ContainsKey(drToptab(1).ToString) Then
                        Exit For
                    End If
                    If bottomTopName = String.Empty Then
                        bottomTopName = drToptab(0)
                    End If
                    ' For example, take the rows (5, Auth, Basic), (6, Auth, Windows) and (7,
                    ' Logging, empty). Row 5 adds the node Auth with Tag 5. Row 6 is skipped
                    ' because Auth already exists. Row 7 adds Logging with Tag 7 and gives it no
                    ' children.
                    tvwVirCommon.Nodes("VirtualDirectoriesReports").Nodes("WebSiteSettings").Nodes.Add(key:=drToptab(1), text:=drToptab(1), imageKey:="Uncheck", selectedImageKey:="Uncheck").Tag = drToptab(0)
                    If Not drToptab(2) = String.Empty Then
                        ' This fetches every bottom tab of the current top tab at once. That is
                        ' why later rows with the same top tab can be skipped without losing
                        ' children. In the example, it gives Auth the children Basic (Tag 5) and
                        ' Windows (Tag 6).
                        objSQLQuery = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'Web Site Settings' AND [Report Category]= 'Virtual Directories Reports' AND [Report Type] = '0' AND [Report Top Tab]= " + IISGlobalDB.Quotes(drToptab(1))
                        objOLEDBCommand = New OleDbCommand(objSQLQuery, objConn)
                        objOLEDBAdapter = New OleDbDataAdapter(objOLEDBCommand)
                        objOLEDBAdapter.Fill(objDATASET, "Bottom Tab")
                        For Each drBottomtab In objDATASET.Tables("Bottom Tab").Rows
                            For Each dcBottomtab In objDATASET.Tables("Bottom Tab").Columns
                                ' Bottom-tab nodes are keyed and titled by the bottom tab name and
                                ' tagged with their own Report ID, not the top tab's.
                                tvwVirCommon.Nodes("VirtualDirectoriesReports").Nodes("WebSiteSettings").Nodes.Item(drToptab(1)).Nodes.Add(drBottomtab(1), drBottomtab(1), "Uncheck", "Uncheck").Tag = drBottomtab(0)
                                Exit For
                            Next
                        Next
                        ' Resetting this table empties it while it stays in the dataset. The next
                        ' top tab's Fill then starts from no rows instead of adding to the
                        ' previous top tab's children.
                        objDATASET.Tables("Bottom Tab").Reset()
                    End If
                    Exit For
                Next
            Next
            ' This clears both the "Tables(0)" and "Bottom Tab" tables before the ASP.NET queries
            ' reuse the dataset.
            objDATASET.Reset()
            objOLEDBCommand.Dispose()
            objOLEDBAdapter.Dispose()

            'subchildnode

            'SubCategory
            ' Category added bottom tab for webserver
            objSQLQuery = "Select [Report Subcategory] from tblPowerReports where [Report Category] = 'Virtual Directories Reports' AND [Report Subcategory] = 'ASP.NET Settings' AND [Report Type] = '0'" & _
                               " GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"

            objOLEDBCommand = New OleDbCommand(objSQLQuery, objConn)

            objOLEDBAdapter = New OleDbDataAdapter(objOLEDBCommand)
            objOLEDBAdapter.Fill(objDATASET)
            For Each drToptab In objDATASET.Tables(0).Rows
                For Each dcToptab In objDATASET.Tables(0).Columns
                    ' This node depends on the root as well. It is added after all Web Site
                    ' Settings nodes, so it appears below that branch.
                    tvwVirCommon.Nodes("VirtualDirectoriesReports").Nodes.Add(key:="ASPdotNetSettings", Text:=drToptab(dcToptab), SelectedImageKey:="Uncheck", imageKey:="Uncheck")
                    Exit For
                Next
            Next
            objDATASET.Reset()
            objOLEDBCommand.Dispose()
            objOLEDBAdapter.Dispose()


            'fetching bottom tab 
            objSQLQuery = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'ASP.NET Settings' AND [Report Category]= 'Virtual Directories Reports' AND [Report Type] = '0'"
            objOLEDBCommand = New OleDbCommand(objSQLQuery, objConn)
            objOLEDBAdapter = New OleDbDataAdapter(objOLEDBCommand)
            objOLEDBAdapter.Fill(objDATASET, "Tables(0)")
            ' The ASP.NET branch follows the same steps as the Web Site Settings branch. The
            ' differences are the subcategory filter and the parent key "ASPdotNetSettings".
            For Each drToptab In objDATASET.Tables(0).Rows
                For Each dcToptab In objDATASET.Tables(0).Columns
                    If tvwVirCommon.Nodes("VirtualDirectoriesReports").Nodes("ASPdotNetSettings").Nodes.ContainsKey(drToptab(1).ToString) Then
                        Exit For
                    End If
                    tvwVirCommon.Nodes("VirtualDirectoriesReports").Nodes("ASPdotNetSettings").Nodes.Add(key:=drToptab(1), text:=drToptab(1), imageKey:="Uncheck", selectedImageKey:="Uncheck").Tag = drToptab(0)
                    If Not drToptab(2) = String.Empty Then
                        objSQLQuery = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'ASP.NET Settings' AND [Report Category]= 'Virtual Directories Reports' AND [Report Type] = '0' AND [Report Top Tab]= " + IISGlobalDB.Quotes(drToptab(1))
                        objOLEDBCommand = New OleDbCommand(objSQLQuery, objConn)
                        objOLEDBAdapter = New OleDbDataAdapter(objOLEDBCommand)
                        objOLEDBAdapter.Fill(objDATASET, "Bottom Tab")
                        For Each drBottomtab In objDATASET.Tables("Bottom Tab").Rows
                            For Each dcBottomtab In objDATASET.Tables("Bottom Tab").Columns
                                tvwVirCommon.Nodes("VirtualDirectoriesReports").Nodes("ASPdotNetSettings").Nodes.Item(drToptab(1)).Nodes.Add(drBottomtab(1), drBottomtab(1), "Uncheck", "Uncheck").Tag = drBottomtab(0)
                                Exit For
                            Next
                        Next
                        ' This empties the bottom-tab rows so the next ASP.NET top tab does not
                        ' inherit this one's children.
                        objDATASET.Tables("Bottom Tab").Reset()
                    End If
                    Exit For
                Next
            Next

            objDATASET.Reset()
            objOLEDBCommand.Dispose()
            objOLEDBAdapter.Dispose()
            ' Only the root is expanded. The subcategory and top-tab nodes stay collapsed.
            tvwVirCommon.Nodes("VirtualDirectoriesReports").Expand()
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ' The error is logged under the form name and method name, and only the exception
            ' message is recorded. Nodes added before the failure stay in the tree.
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmcomparisonReports", MethodInfo.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            ' The Finally block closes the connection whether the build finished or failed.
            mVariables.CloseConnection(objConn)
            IISGlobalDB = Nothing
        End Try

    End Sub

End Class
