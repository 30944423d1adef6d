' Builds the built-in report tree in tvwReports from the tblPowerReports table of the
' IISGlobalDatabase.mdb Access file next to the executable, using only rows whose Report Type is
' '5'. The method runs three fixed sections in order: Web Sites (Web Site Settings and ASP.NET
' Settings branches), Virtual Directories (the same two branches), then Application Pools (tab
' nodes directly under the root). Each step resets one shared DataSet, fills it from a new OleDb
' command on one shared connection, and adds nodes by key, so later steps depend on nodes added
' earlier. The form member CheckTopTabAdded carries the last expanded top tab across every
' section, and any exception is logged and ends the build, leaving the nodes added so far.
Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

    'The function is calling to show the Built-In Reports Tree
    Private Sub ShowBuiltinReportsPowerExportTreeview()
        Dim IISGlobalDatabase As String
        Dim IISGlobalDatabasepath As String
        Dim DBConnection As Object = Nothing
        Dim strQuery As String
        Dim DBCommand As OleDb.OleDbCommand
        Dim DBAdapter As OleDb.OleDbDataAdapter
        Dim objdatabase As New Pelvera.ARKIIS.Common.DataBase
        Dim objDataset As New DataSet
        Dim objDatarow As Object
        Dim objDataColumn As Object
        Dim objDatacolumn1 As Object
        Dim objDatarow1 As Object
        'Adding report types to an array
        Dim arrreporttype() As String = {"website", "virtual", "application pool", "websitesettings", "ASP.NETSettings"}
        Dim isafter437 As Boolean = False
        Dim FirstTime As String = String.Empty

        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            IISGlobalDatabase = "IISGlobalDatabase.mdb"
            ' Trimming any trailing backslash before adding one gives a single separator either
            ' way, so both "C:\App\" and "C:\App" become "C:\App\IISGlobalDatabase.mdb".
            IISGlobalDatabasepath = Common.Product.GetApplicationStartupPath().TrimEnd("\"c) + "\" + IISGlobalDatabase
            'calling method to open a connection to the database
            objdatabase.OpenConnection(DBConnection, IISGlobalDatabasepath)
            'Cleanup the treeview before adding
            tvwReports.Nodes.Clear()
            ' Image indexes used below are 0 for the Web Sites root, 1 for the Virtual Directories
            ' root, 3 for the Application Pools root and Web Site Settings nodes, 4 for ASP.NET
            ' Settings nodes and 5 for every top and bottom tab node.
            tvwReports.ImageList = imgBuiltinReports

            'Creating BuiltinReports Tree

            'Adding Website reports in the tree
            strQuery = "Select [Report Category] from tblPowerReports where [Report Category] = 'Web Sites Reports' AND [Report Type] = '5' Group By [Report Category] ORDER BY [Report Category] DESC"
            ' GROUP BY on an exact category gives at most one row, so at most one root node. If
            ' the table has no such row, no root is added, Nodes("WebSiteReports") later returns
            ' Nothing, and the next Add throws into the Catch.
            DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
            DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
            DBAdapter.Fill(objDataset)
            For Each objDatarow In objDataset.Tables(0).Rows
                For Each objDataColumn In objDataset.Tables(0).Columns
                    ' The key "WebSiteReports" is what every later lookup in this section uses.
                    ' Only one column is selected, so the inner loop adds one node per row.
                    tvwReports.Nodes.Add("WebSiteReports", objDatarow(objDataColumn), 0, 0)
                Next
            Next
            'Adding Website subreports in the tree
            objDataset.Reset()
            DBCommand.Dispose()
            DBAdapter.Dispose()
            strQuery = "Select [Report Subcategory] from tblPowerReports where [Report Subcategory] = 'Web Site Settings' AND [Report Type] = '5' GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"
            DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
            DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
            DBAdapter.Fill(objDataset)
            For Each objDatarow In objDataset.Tables(0).Rows
                For Each objDataColumn In objDataset.Tables(0).Columns
                    ' Exit For stops the column loop after its first pass, so each row adds
                    ' exactly one subcategory node.
                    tvwReports.Nodes("WebSiteReports").Nodes.Add("WebSiteSettings", objDatarow(objDataColumn), 3, 3)
                    Exit For
                Next
            Next

            ' Reset drops every table from the DataSet. Without it, the Fill below would create a
            ' second table and Tables(0) would still point at the subcategory rows from the
            ' previous query.
            objDataset.Reset()
            DBCommand.Dispose()
            DBAdapter.Dispose()
            strQuery = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'Web Site Settings' AND [Report Category]= 'Web Sites Reports' AND [Report Type] = '5'"
            DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
            DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
            ' The table is literally named "Tables(0)". Because the DataSet was just reset, it
            ' lands at index 0, and the "Bottom Tab" table filled inside the loop sits at index 1,
            ' leaving Tables(0) unchanged.
            DBAdapter.Fill(objDataset, "Tables(0)")

            ' One row per report. The first row for a top tab adds that tab and all of its bottom
            ' tabs, and later rows with the same top tab are skipped. Example: rows
            ' (10,"General","Limits"), (11,"General","Logging"), (12,"Security",""). Row 10 adds
            ' "General" with children "Limits" and "Logging". Row 11 is skipped. Row 12 adds
            ' "Security" as a leaf.
            For Each objDatarow In objDataset.Tables(0).Rows
                For Each objDataColumn In objDataset.Tables(0).Columns
                    ' Only the last top tab that received bottom tabs is remembered, so the skip
                    ' relies on rows sharing a top tab arriving one after another. This method
                    ' never clears the value, so it carries over from earlier sections and earlier
                    ' calls.
                    If objDatarow(1).ToString() = CheckTopTabAdded.ToString() Then
                        Exit For
                    End If
                    ' Key and text are both the top tab text, and Tag is that first row's Report
                    ' ID. The key is what Nodes.Item uses further down to find this node again.
                    tvwReports.Nodes("WebSiteReports").Nodes("WebSiteSettings").Nodes.Add(objDatarow(1), objDatarow(1), 5, 5).Tag = objDatarow(0)
                    ' A row with no bottom tab stays a leaf and leaves CheckTopTabAdded unchanged.
                    If objDatarow(2) = String.Empty Then
                        Exit For
                    End If
                    ' This query returns every report under this top tab, including the current
                    ' row, so the current report also appears as a child carrying its own bottom
                    ' tab.
                    strQuery = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'Web Site Settings' AND [Report Category]= 'Web Sites Reports' AND [Report Type] = '5' AND [Report Top Tab]= " + objdatabase.Quotes(objDatarow(1))
                    DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
                    DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
                    DBAdapter.Fill(objDataset, "Bottom Tab")
                    For Each objDatarow1 In objDataset.Tables("Bottom Tab").Rows
                        For Each objDatacolumn1 In objDataset.Tables("Bottom Tab").Columns
                            ' Nodes.Item(key) returns the first node with that key. Each child is
                            ' keyed and labelled by its bottom tab, with its own Report ID as Tag.
                            tvwReports.Nodes("WebSiteReports").Nodes("WebSiteSettings").Nodes.Item(objDatarow(1)).Nodes.Add(objDatarow1(1), objDatarow1(1), 5, 5).Tag = objDatarow1(0)
                            ' Set only when at least one bottom row exists, so later rows with
                            ' this top tab hit the skip at the start of the loop.
                            CheckTopTabAdded = objDatarow(1)
                            Exit For
                        Next
                    Next
                    ' DataTable.Reset removes the rows and columns, so the next Fill into "Bottom
                    ' Tab" rebuilds the table instead of appending to the previous top tab's rows.
                    objDataset.Tables("Bottom Tab").Reset()
                    ' The column loop never goes past its first pass, so each row is handled
                    ' exactly once.
                    Exit For
                Next
            Next
            'Adding Website subreports in the tree
            objDataset.Reset()
            DBCommand.Dispose()
            DBAdapter.Dispose()
            ' Same pattern as the Web Site Settings branch. Like the query at the start of that
            ' branch, it filters only on subcategory and type, not on category.
            strQuery = "Select [Report Subcategory] from tblPowerReports where [Report Subcategory] = 'ASP.NET Settings' AND [Report Type] = '5' GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"
            DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
            DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
            DBAdapter.Fill(objDataset)
            For Each objDatarow In objDataset.Tables(0).Rows
                For Each objDataColumn In objDataset.Tables(0).Columns
                    ' The key "ASPdotNetSettings" is reused under the Virtual Directories root.
                    ' Lookups are always made through the parent node, so the two never clash.
                    tvwReports.Nodes("WebSiteReports").Nodes.Add("ASPdotNetSettings", objDatarow(objDataColumn), 4, 4)
                    Exit For
                Next
            Next

            objDataset.Reset()
            DBCommand.Dispose()
            DBAdapter.Dispose()
            strQuery = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'ASP.NET Settings' AND [Report Category]= 'Web Sites Reports' AND [Report Type] = '5'"
            DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
            DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
            DBAdapter.Fill(objDataset, "Tables(0)")
            For Each objDatarow In objDataset.Tables(0).Rows
                For Each objDataColumn In objDataset.Tables(0).Columns
                    ' CheckTopTabAdded may still hold the last top tab from Web Site Settings, so
                    ' an ASP.NET row whose top tab matches it is skipped here.
                    If objDatarow(1).ToString() = CheckTopTabAdded.ToString() Then
                        Exit For
                    End If
                    ' The Else branch below does the same work as the unconditional code in the
                    ' Web Site Settings branch.
                    tvwReports.Nodes("WebSiteReports").Nodes("ASPdotNetSettings").Nodes.Add(objDatarow(1), objDatarow(1), 5, 5).Tag = objDatarow(0)
                    If objDatarow(2) = String.Empty Then
                        Exit For
                    Else
                        strQuery = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'ASP.NET Settings' AND [Report Category]= 'Web Sites Reports' AND [Report Type] = '5' AND [Report Top Tab]= " + objdatabase.Quotes(objDatarow(1))
                        DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
                        DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
                        DBAdapter.Fill(objDataset, "Bottom Tab")
                        For Each objDatarow1 In objDataset.Tables("Bottom Tab").Rows
                            For Each objDatacolumn1 In objDataset.Tables("Bottom Tab").Columns
                                tvwReports.Nodes("WebSiteReports").Nodes("ASPdotNetSettings").Nodes.Item(objDatarow(1)).Nodes.Add(objDatarow1(1), objDatarow1(1), 5, 5).Tag = objDatarow1(0)
                                CheckTopTabAdded = objDatarow(1)
                                Exit For
                            Next
                        Next
                        objDataset.Tables("Bottom Tab").Reset()
                    End If
                    Exit For
                Next
            Next

            objDataset.Reset()
            DBCommand.Dispose()
            DBAdapter.Dispose()
            ' The root is expanded only after all of its child nodes are built.
            tvwReports.Nodes("WebSiteReports").Expand()
            tvwReports.ImageList = imgBuiltinReports


            'Adding Virtualdirectory reports in the tree
            strQuery = "Select [Report Category] from tblPowerReports where [Report Category] = 'Virtual Directories Reports' AND [Report Type] = '5' Group By [Report Category] ORDER BY [Report Category] DESC"
            ' From here on, each Virtual Directories query repeats the Web Sites steps, swapping
            ' the category in every filter.
            DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
            DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
            DBAdapter.Fill(objDataset)
            For Each objDatarow In objDataset.Tables(0).Rows
                For Each objDataColumn In objDataset.Tables(0).Columns
                    tvwReports.Nodes.Add("VirtualDirectoriesReports", objDatarow(objDataColumn), 1, 1)
                Next
            Next
            'Adding Virtualdirectory subreports in the tree
            objDataset.Reset()
            DBCommand.Dispose()
            DBAdapter.Dispose()
            ' Unlike the Web Sites subcategory queries, this one also filters on category, so it
            ' yields a node only when Virtual Directories rows exist for the subcategory.
            strQuery = "Select [Report Subcategory] from tblPowerReports where [Report Category] = 'Virtual Directories Reports' AND [Report Subcategory] = 'Web Site Settings' AND [Report Type] = '5' GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"
            DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
            DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
            DBAdapter.Fill(objDataset)
            For Each objDatarow In objDataset.Tables(0).Rows
                For Each objDataColumn In objDataset.Tables(0).Columns
                    tvwReports.Nodes("VirtualDirectoriesReports").Nodes.Add("WebSiteSettings", objDatarow(objDataColumn), 3, 3)
                    Exit For
                Next
            Next

            objDataset.Reset()
            DBCommand.Dispose()
            DBAdapter.Dispose()
            strQuery = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'Web Site Settings' AND [Report Category]= 'Virtual Directories Reports' AND [Report Type] = '5'"
            DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
            DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
            DBAdapter.Fill(objDataset, "Tables(0)")

            For Each objDatarow In objDataset.Tables(0).Rows
                For Each objDataColumn In objDataset.Tables(0).Columns
                    ' CheckTopTabAdded is not cleared between sections, so a top tab text last
                    ' expanded under Web Sites is still matched here.
                    If objDatarow(1).ToString() = CheckTopTabAdded.ToString() Then
                        Exit For
                    End If
                    If FirstTime = String.Empty Then
                        ' Captures the Report ID of the first top tab row reached in this branch.
                        ' FirstTime is only filled while it is still empty.
                        FirstTime = objDatarow(0)
                    End If
                    tvwReports.Nodes("VirtualDirectoriesReports").Nodes("WebSiteSettings").Nodes.Add(objDatarow(1), objDatarow(1), 5, 5).Tag = objDatarow(0)
                    If objDatarow(2) = String.Empty Then
                        Exit For
                    End If
                    strQuery = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'Web Site Settings' AND [Report Category]= 'Virtual Directories Reports' AND [Report Type] = '5' AND [Report Top Tab]= " + objdatabase.Quotes(objDatarow(1))
                    DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
                    DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
                    DBAdapter.Fill(objDataset, "Bottom Tab")
                    For Each objDatarow1 In objDataset.Tables("Bottom Tab").Rows
                        For Each objDatacolumn1 In objDataset.Tables("Bottom Tab").Columns
                            ' Both "WebSiteSettings" lookups resolve under the Virtual Directories
                            ' root, not the Web Sites root with the same key.
                            tvwReports.Nodes("VirtualDirectoriesReports").Nodes("WebSiteSettings").Nodes.Item(objDatarow(1)).Nodes.Add(objDatarow1(1), objDatarow1(1), 5, 5).Tag = objDatarow1(0)
                            CheckTopTabAdded = objDatarow(1)
                            Exit For
                        Next
                    Next
                    objDataset.Tables("Bottom Tab").Reset()
                    Exit For
                Next
            Next
            'Adding Virtualdirectory subreports in the tree
            objDataset.Reset()
            DBCommand.Dispose()
            DBAdapter.Dispose()
            strQuery = "Select [Report Subcategory] from tblPowerReports where [Report Category] = 'Virtual Directories Reports' AND [Report Subcategory] = 'ASP.NET Settings' AND [Report Type] = '5' GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"
            DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
            DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
            DBAdapter.Fill(objDataset)
            For Each objDatarow In objDataset.Tables(0).Rows
                For Each objDataColumn In objDataset.Tables(0).Columns
                    ' Image index 4 matches the ASP.NET Settings node under Web Sites.
                    tvwReports.Nodes("VirtualDirectoriesReports").Nodes.Add("ASPdotNetSettings", objDatarow(objDataColumn), 4, 4)
                    Exit For
                Next
            Next

            objDataset.Reset()
            DBCommand.Dispose()
            DBAdapter.Dispose()
            strQuery = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'ASP.NET Settings' AND [Report Category]= 'Virtual Directories Reports' AND [Report Type] = '5'"
            DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
            DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
            DBAdapter.Fill(objDataset, "Tables(0)")
            For Each objDatarow In objDataset.Tables(0).Rows
                For Each objDataColumn In objDataset.Tables(0).Columns
                    ' The skip rule is the same as in the other branches, still using the shared
                    ' CheckTopTabAdded.
                    If objDatarow(1).ToString() = CheckTopTabAdded.ToString() Then
                        Exit For
                    End If
                    tvwReports.Nodes("VirtualDirectoriesReports").Nodes("ASPdotNetSettings").Nodes.Add(objDatarow(1), objDatarow(1), 5, 5).Tag = objDatarow(0)
                    If objDatarow(2) = String.Empty Then
                        Exit For
                    Else
                        strQuery = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'ASP.NET Settings' AND [Report Category]= 'Virtual Directories Reports' AND [Report Type] = '5' AND [Report Top Tab]= " + objdatabase.Quotes(objDatarow(1))
                        DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
                        DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
                        DBAdapter.Fill(objDataset, "Bottom Tab")
                        For Each objDatarow1 In objDataset.Tables("Bottom Tab").Rows
                            For Each objDatacolumn1 In objDataset.Tables("Bottom Tab").Columns
                                ' Bottom tabs are added under the matching top tab by key, with
                                ' each child's Tag holding its own Report ID.
                                tvwReports.Nodes("VirtualDirectoriesReports").Nodes("ASPdotNetSettings").Nodes.Item(objDatarow(1)).Nodes.Add(objDatarow1(1), objDatarow1(1), 5, 5).Tag = objDatarow1(0)
                                CheckTopTabAdded = objDatarow(1)
                                Exit For
                            Next
                        Next
                        objDataset.Tables("Bottom Tab").Reset()
                    End If
                    Exit For
                Next
            Next

            objDataset.Reset()
            DBCommand.Dispose()
            DBAdapter.Dispose()
            ' The Virtual Directories root is expanded once both of its branches are filled.
            tvwReports.Nodes("VirtualDirectoriesReports").Expand()

            tvwReports.ImageList = imgBuiltinReports

            'Adding Application Pool Reports in the tree
            strQuery = "Select [Report Category] from tblPowerReports where [Report Category] = 'Application Pools Reports' AND [Report Type] = '5' Group By [Report Category] ORDER BY [Report Category] DESC"
            DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
            DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
            DBAdapter.Fill(objDataset)
            For Each objDatarow In objDataset.Tables(0).Rows
                For Each objDataColumn In objDataset.Tables(0).Columns
                    ' The Application Pools root reuses image index 3, the same image as the Web
                    ' Site Settings nodes.
                    tvwReports.Nodes.Add("ApplicationPoolReports", objDatarow(objDataColumn), 3, 3)
                Next
            Next

            objDataset.Reset()
            DBCommand.Dispose()
            DBAdapter.Dispose()
            ' Application pool rows use the category name as their subcategory as well, and top
            ' tabs hang directly from the root with no subcategory level.
            strQuery = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports where [Report Subcategory]= 'Application Pools Reports' AND [Report Category]= 'Application Pools Reports' AND [Report Type] = '5'"
            DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
            DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
            DBAdapter.Fill(objDataset, "Tables(0)")
            ' Cleared so it captures the first Report ID of this section rather than keeping the
            ' Virtual Directories value.
            FirstTime = String.Empty
            For Each objDatarow In objDataset.Tables(0).Rows
                For Each objDataColumn In objDataset.Tables(0).Columns
                    If objDatarow(1).ToString() = CheckTopTabAdded.ToString() Then
                        Exit For
                    End If
                    If FirstTime = String.Empty Then
                        FirstTime = objDatarow(0)
                    End If
                    tvwReports.Nodes("ApplicationPoolReports").Nodes.Add(objDatarow(1), objDatarow(1), 5, 5).Tag = objDatarow(0)
                    If objDatarow(2) = String.Empty Then
                        Exit For
                    End If
                    strQuery = "Select [Report ID],[Report Bottom Tab] from tblPowerReports where [Report SubCategory]= 'Application Pools Reports' AND [Report Category]= 'Application Pools Reports' AND [Report Type] = '5' AND [Report Top Tab]= " + objdatabase.Quotes(objDatarow(1))
                    DBCommand = New OleDb.OleDbCommand(strQuery, DBConnection)
                    DBAdapter = New OleDb.OleDbDataAdapter(DBCommand)
                    DBAdapter.Fill(objDataset, "Bottom Tab")
                    For Each objDatarow1 In objDataset.Tables("Bottom Tab").Rows
                        For Each objDatacolumn1 In objDataset.Tables("Bottom Tab").Columns
                            ' The top tab node is found by its key directly under the Application
                            ' Pools root.
                            tvwReports.Nodes("ApplicationPoolReports").Nodes.Item(objDatarow(1)).Nodes.Add(objDatarow1(1), objDatarow1(1), 5, 5).Tag = objDatarow1(0)
                            CheckTopTabAdded = objDatarow(1)
                            Exit For
                        Next
                    Next
                    ' The bottom tab table is emptied of rows and columns before the next top
                    ' tab's query fills it again.
                    objDataset.Tables("Bottom Tab").Reset()
                    Exit For
                Next
            Next
            objDataset.Reset()
            DBCommand.Dispose()
            DBAdapter.Dispose()

            ' Expanding happens after the build, so the last root shows all of its top tabs.
            tvwReports.Nodes("ApplicationPoolReports").Expand()
            ' The connection is closed only after the final query, because every command above was
            ' created on it.
            CloseConnection(DBConnection)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Catch Ex As Exception
            ' The exception is logged and not rethrown. Nodes added before the failure remain in
            ' tvwReports, and the caller gets no signal that the build stopped.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("frmBuiltinReports", System.Reflection.MethodBase.GetCurrentMethod().Name & "-" & "ShowBuiltinReportsTreeview", Ex.Message)
            ' The connection is closed and the cursor restored on the failure path too, matching
            ' the success path.
            CloseConnection(DBConnection)
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

End Class
