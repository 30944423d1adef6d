' Builds the web site report tree in the export form from the tblPowerReports table of the Access
' database IISGlobalDatabase.mdb, found beside the application. One method runs a fixed series of
' OleDb queries over one connection. Each query fills a shared DataSet that is reset between
' steps. The rows become nested TreeView nodes: the Web Sites Reports root, its Web Site Settings
' and ASP.NET Settings children, their top tabs, and the bottom tabs under each top tab. The form
' field CheckTopTabAdded remembers the last expanded top tab, so rows that follow for that tab are
' skipped.
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Reflection
Imports System.Drawing.Imaging


Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

#Region "IIS Web Site Report Treeview Population "
    ''' <summary>
    ''' Later queries look nodes up by the keys given here ("WebSiteReports", "WebSiteSettings",
    ''' "ASPdotNetSettings" and each top tab's text). So the root and subcategory steps must run
    ''' first and must find their rows, or the later Nodes(key) lookups return Nothing.
    ''' </summary>
    Private Sub ShowWebSitePowerExportTreeview()

        Dim LoopChoice, ColumnData, BottomTab, ColumnNames As Object
        Dim query As String, databasePath As String, databaseName As String
        Dim connection As OleDbConnection = Nothing
        Dim CmdAddOnSettings As OleDbCommand
        Dim Adp As OleDbDataAdapter
        Dim dbconnect As New DataBase
        Dim DatasetAddOnSettings As DataSet = New DataSet
        Dim ArrReportCategory As String() = {"website", "virtual", "application pool", "websitesettings", "ASP.NETSettings"}
        Dim Addon As Boolean = False
        Dim Databases As New DBSupport()

        Try
            Cursor.Current = Cursors.WaitCursor
            databaseName = "IISGlobalDatabase.mdb"
            ' TrimEnd removes any trailing backslash before one is appended, so the path has
            ' exactly one separator whether or not the startup path ends in "\".
            databasePath = Product.GetApplicationStartupPath().TrimEnd("\"c) & "\" & databaseName
            dbconnect.OpenConnection(connection, databasePath)
            ' The tree is cleared before it is rebuilt, so calling this again does not duplicate
            ' nodes.
            tvwReports.Nodes.Clear()
            tvwReports.ImageList = imgWebSiteReports

            'Binding Web Site Report Category
            query = "Select [Report Category] from tblPowerReports where [Report Category] = 'Web Sites Reports' AND [Report Type] = '0' Group By [Report Category] ORDER BY [Report Category] DESC"
            CmdAddOnSettings = New OleDbCommand(query, connection)
            Adp = New OleDbDataAdapter(CmdAddOnSettings)
            Adp.Fill(DatasetAddOnSettings)
            For Each LoopChoice In DatasetAddOnSettings.Tables(0).Rows
                For Each ColumnData In DatasetAddOnSettings.Tables(0).Columns
                    ' Only one column is selected and GROUP BY collapses duplicates, so this adds
                    ' at most one root node, keyed "WebSiteReports" with image 44.
                    tvwReports.Nodes.Add("WebSiteReports", LoopChoice(ColumnData), 44, 44)
                Next ColumnData
            Next LoopChoice
            ' Reset drops every table, so the next Fill creates a fresh first table and Tables(0)
            ' holds only that query's rows instead of rows merged into the old table.
            DatasetAddOnSettings.Reset()
            CmdAddOnSettings.Dispose()
            Adp.Dispose()

            'Binding Web Site Settings Category
            query = "Select [Report Subcategory] from tblPowerReports where [Report Subcategory] = 'Web Site Settings' AND [Report Type] = '0' GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"
            CmdAddOnSettings = New OleDbCommand(query, connection)
            Adp = New OleDbDataAdapter(CmdAddOnSettings)
            Adp.Fill(DatasetAddOnSettings)
            For Each LoopChoice In DatasetAddOnSettings.Tables(0).Rows
                For Each ColumnData In DatasetAddOnSettings.Tables(0).Columns
                    ' Exit For ends the column loop after the first column, so each row adds
                    ' exactly one node.
                    tvwReports.Nodes("WebSiteReports").Nodes.Add("WebSiteSettings", LoopChoice(ColumnData), 45, 45)
                    Exit For
                Next ColumnData
            Next LoopChoice
            DatasetAddOnSettings.Reset()
            CmdAddOnSettings.Dispose()
            Adp.Dispose()

            'Selecting Top Tab in report category web site settings
            query = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'Web Site Settings' AND [Report Category]= 'Web Sites Reports' AND [Report Type] = '0'"
            CmdAddOnSettings = New OleDbCommand(query, connection)
            Adp = New OleDbDataAdapter(CmdAddOnSettings)
            ' The literal table name "Tables(0)" is only a label. After the Reset it is the only
            ' table, so Tables(0) by index finds it, and the "Bottom Tab" table added later
            ' becomes Tables(1).
            Adp.Fill(DatasetAddOnSettings, "Tables(0)")
            For Each LoopChoice In DatasetAddOnSettings.Tables(0).Rows
                For Each ColumnData In DatasetAddOnSettings.Tables(0).Columns
                    ' Only the last expanded top tab is compared. Several rows that share a top
                    ' tab, one per bottom tab, are skipped when they directly follow the row that
                    ' expanded that tab.
                    If LoopChoice(1).ToString() = CheckTopTabAdded.ToString() Then
                        Exit For
                    Else
                        ' The node key is the top tab text, which the bottom-tab step below uses
                        ' to find it. The image index is the report ID minus one (ID 12 uses image
                        ' 11), and Tag keeps the report ID itself.
                        tvwReports.Nodes("WebSiteReports").Nodes("WebSiteSettings").Nodes.Add(LoopChoice(1), LoopChoice(1), CInt(LoopChoice(0) - 1), CInt(LoopChoice(0) - 1)).Tag = LoopChoice(0)
                        ' A row with no bottom tab makes its top tab a leaf, and CheckTopTabAdded
                        ' is not updated for it.
                        If LoopChoice(2) = String.Empty Then
                            Exit For
                        Else
                            'Selecting Bottom Tab for corrsp top Tab
                            query = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'Web Site Settings'" + " AND [Report Category]= 'Web Sites Reports' AND [Report Type] = '0'" + " AND [Report Top Tab]= " & dbconnect.Quotes(LoopChoice(1))
                            CmdAddOnSettings = New OleDbCommand(query, connection)
                            Adp = New OleDbDataAdapter(CmdAddOnSettings)
                            ' The bottom-tab rows go into a second named table of the same
                            ' DataSet, so the outer loop over Tables(0) is not disturbed.
                            Adp.Fill(DatasetAddOnSettings, "Bottom Tab")
                            For Each ColumnNames In DatasetAddOnSettings.Tables("Bottom Tab").Rows
                                For Each BottomTab In DatasetAddOnSettings.Tables("Bottom Tab").Columns
                                    ' Each bottom tab is nested under its top tab, using the same
                                    ' rule of image equals report ID minus one and Tag equals
                                    ' report ID.
                                    tvwReports.Nodes("WebSiteReports").Nodes("WebSiteSettings").Nodes(LoopChoice(1)).Nodes.Add(ColumnNames(1), ColumnNames(1), CInt(ColumnNames(0) - 1), CInt(ColumnNames(0) - 1)).Tag = ColumnNames(0)
                                    CheckTopTabAdded = LoopChoice(1)
                                    Exit For
                                Next BottomTab
                            Next ColumnNames
                            ' Resetting this table clears its rows and schema. The next top tab's
                            ' Fill then starts empty instead of appending to, and re-adding, the
                            ' previous tab's bottom tabs.
                            DatasetAddOnSettings.Tables("Bottom Tab").Reset()
                            ' Every branch leaves the column loop on its first pass, so each
                            ' top-tab row is handled once.
                            Exit For
                        End If
                    End If
                Next ColumnData
            Next LoopChoice
            ' This clears both the "Tables(0)" and "Bottom Tab" tables before the ASP.NET Settings
            ' queries reuse the DataSet.
            DatasetAddOnSettings.Reset()
            CmdAddOnSettings.Dispose()
            Adp.Dispose()

            'Binding ASP.NET Settings Category
            query = "Select [Report Subcategory] from tblPowerReports where [Report Subcategory] = 'ASP.NET Settings' AND [Report Type] = '0' GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"
            CmdAddOnSettings = New OleDbCommand(query, connection)
            Adp = New OleDbDataAdapter(CmdAddOnSettings)
            Adp.Fill(DatasetAddOnSettings)
            For Each LoopChoice In DatasetAddOnSettings.Tables(0).Rows
                For Each ColumnData In DatasetAddOnSettings.Tables(0).Columns
                    ' This adds the second child under the root, keyed "ASPdotNetSettings" with
                    ' image 46. It runs only if the subcategory query returns a row.
                    tvwReports.Nodes("WebSiteReports").Nodes.Add("ASPdotNetSettings", LoopChoice(ColumnData), 46, 46)
                    Exit For
                Next ColumnData
            Next LoopChoice
            DatasetAddOnSettings.Reset()
            CmdAddOnSettings.Dispose()
            Adp.Dispose()

            'Selecting Top Tab in report category ASP.NET settings
            CheckTopTabAdded = String.Empty
            query = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'ASP.NET Settings' AND [Report Category]= 'Web Sites Reports' AND [Report Type] = '0'"
            CmdAddOnSettings = New OleDbCommand(query, connection)
            Adp = New OleDbDataAdapter(CmdAddOnSettings)
            ' This mirrors the Web Site Settings top-tab step, filtered to the ASP.NET Settings
            ' subcategory. It depends on the DataSet having been reset just above.
            Adp.Fill(DatasetAddOnSettings, "Tables(0)")
            For Each LoopChoice In DatasetAddOnSettings.Tables(0).Rows
                For Each ColumnData In DatasetAddOnSettings.Tables(0).Columns
                    ' CheckTopTabAdded was cleared before this loop, so only ASP.NET Settings top
                    ' tabs are compared here.
                    If LoopChoice(1).ToString() = CheckTopTabAdded.ToString() Then
                        Exit For
                    Else
                        ' The top tab is keyed by its text under "ASPdotNetSettings", so two
                        ' subcategories may hold top tabs with the same text without clashing.
                        tvwReports.Nodes("WebSiteReports").Nodes("ASPdotNetSettings").Nodes.Add(LoopChoice(1), LoopChoice(1), CInt(LoopChoice(0) - 1), CInt(LoopChoice(0) - 1)).Tag = LoopChoice(0)
                        If LoopChoice(2) = String.Empty Then
                            Exit For
                        Else
                            'Selecting Bottom Tab for corrsp top Tab
                            query = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'ASP.NET Settings'" + " AND [Report Category]= 'Web Sites Reports' AND [Report Type] = '0'" + " AND [Report Top Tab]= " & dbconnect.Quotes(LoopChoice(1))
                            CmdAddOnSettings = New OleDbCommand(query, connection)
                            Adp = New OleDbDataAdapter(CmdAddOnSettings)
                            Adp.Fill(DatasetAddOnSettings, "Bottom Tab")
                            For Each ColumnNames In DatasetAddOnSettings.Tables("Bottom Tab").Rows
                                For Each BottomTab In DatasetAddOnSettings.Tables("Bottom Tab").Columns
                                    tvwReports.Nodes("WebSiteReports").Nodes("ASPdotNetSettings").Nodes(LoopChoice(1)).Nodes.Add(ColumnNames(1), ColumnNames(1), CInt(ColumnNames(0) - 1), CInt(ColumnNames(0) - 1)).Tag = ColumnNames(0)
                                    CheckTopTabAdded = LoopChoice(1)
                                    Exit For
                                Next BottomTab
                            Next ColumnNames
                            ' This empties the bottom-tab table for the next ASP.NET top tab, for
                            ' the same reason as in the Web Site Settings section.
                            DatasetAddOnSettings.Tables("Bottom Tab").Reset()
                            Exit For
                        End If
                    End If
                Next ColumnData
            Next LoopChoice
            DatasetAddOnSettings.Reset()
            CmdAddOnSettings.Dispose()
            Adp.Dispose()

            ' Only the root is expanded. Subcategory and top-tab nodes stay collapsed.
            tvwReports.Nodes("WebSiteReports").Expand()

            ' The connection is closed and the cursor restored on the success path here, and again
            ' in the Catch block on failure.
            CloseConnection(connection)
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ' Any failure is logged and not rethrown. The tree keeps whatever nodes were added
            ' before the exception.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuiltinReports", MethodBase.GetCurrentMethod().Name & "-" & "ShowBuiltinReportsTreeview", ex.Message)
            Cursor.Current = Cursors.Default
            CloseConnection(connection)
        End Try


    End Sub
#End Region
End Class
