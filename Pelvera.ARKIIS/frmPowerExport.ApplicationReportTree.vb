Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports Microsoft.Web.Administration
Imports System.Reflection
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ARKIIS.UIManagement
Imports Pelvera.ReportViewer.Manager
Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the "Applications Reports" tree. It has a Web Site Settings branch and an ASP.NET
    ''' Settings branch, each holding top tab nodes with their bottom tab nodes. Every leaf's Tag
    ''' holds its Report ID.
    ''' </summary>
    Private Sub ShowApplicationsPowerExportTreeview()

        ' Start of the function

        Dim InitializeReports() As String = {
          "website", "virtual", "application pool", "websitesettings",
          "ASP.NETSettings"
      }

        ' Holds the first Report ID read, which is the base for every image index. It is set only
        ' once per call, so the ASP.NET branch uses the Web Site Settings base too. For example,
        ' with a base of 120, ID 123 gets image 3.
        Dim firstReportID As String = String.Empty
        Dim TopTagSame As Boolean = False
        Dim conPowerReports As Object = Nothing


        Try

            ' sets the cursor to wait

            Cursor.Current = Cursors.WaitCursor


            'creating a instance to the class open connection
            Dim dbActiveControl As New DataBase
            Dim Ds As New DataSet

            'data base name declaration
            Dim strDbName As String
            Dim strConnection As String
            Dim cmdGetDB As OleDb.OleDbDataAdapter
            Dim strCmdText As String

            'storing the data base name
            strDbName = "IISGlobalDatabase.mdb"

            'constructing connection string to the database
            strConnection = (Product.GetApplicationStartupPath.TrimEnd("\") & "\" & strDbName)

            'opening the connection
            dbActiveControl.OpenConnection(conPowerReports, strConnection)

            'initialize the treeview
            tvwReports.Nodes.Clear()
            ' The image list is assigned before any node is added, so the image indexes given to
            ' Add resolve against it.
            tvwReports.ImageList = imgVirtualDirectoryReports


            'creating the instance and getting all the respective reports 
            strCmdText = "Select [Report Category] from tblPowerReports " &
                "where [Report Category] = 'Applications Reports' AND [Report Type] = '0' " &
                "Group By [Report Category] ORDER BY [Report Category] DESC"

            Dim cmdPowerReportsCategory As New OleDbCommand(strCmdText, conPowerReports)
            cmdGetDB = New OleDbDataAdapter(cmdPowerReportsCategory)
            cmdGetDB.Fill(Ds)

            For Each row As Object In Ds.Tables(0).Rows
                For Each col As Object In Ds.Tables(0).Columns
                    ' The key "Applications Reports" is what every later Nodes(...) lookup depends
                    ' on. The filter and GROUP BY allow at most one row.
                    tvwReports.Nodes.Add("Applications Reports", row(col), 64, 64)
                Next
            Next

            ' resets the data set 
            Ds.Reset()

            'disposes the data adapter 
            cmdPowerReportsCategory.Dispose()

            'disposes the data adapter
            cmdGetDB.Dispose()

            'frame the sql statment to retrive the report subcategory from table 
            strCmdText = "Select [Report Subcategory] from tblPowerReports " &
                "where [Report Category] = 'Applications Reports' " &
                "AND [Report Subcategory] = 'Web Site Settings' AND " &
                "[Report Type] = '0' GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"

            'creating an instance to get the report subcategory
            Dim cmdPowerReportsSubCategory = New OleDbCommand(strCmdText, conPowerReports)
            cmdGetDB = New OleDbDataAdapter(cmdPowerReportsSubCategory)
            cmdGetDB.Fill(Ds)

            'code to add the report subcategory to treeview
            For Each row As Object In Ds.Tables(0).Rows
                For Each col As Object In Ds.Tables(0).Columns
                    ' Exit For adds only the first column. The key "WebSiteSettings" is looked up
                    ' by name later.
                    tvwReports.Nodes("Applications Reports").Nodes.Add("WebSiteSettings", row(col), 45, 45)
                    Exit For
                Next
            Next

            'resets the data set
            Ds.Reset()

            'dispose the data adapter 
            cmdPowerReportsSubCategory.Dispose()

            'dispose the data adadpter 
            cmdGetDB.Dispose()


            strCmdText = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports " &
                         "where [Report Subcategory]= 'Web Site Settings' AND [Report Category]= 'Applications Reports' AND [Report Type] = '0'"

            'creating an intance to get the report subcategory
            Dim cmdPowerReportSubcategory As New OleDbCommand(strCmdText, conPowerReports)
            cmdGetDB = New OleDbDataAdapter(cmdPowerReportSubcategory)

            ' Ds was reset, so this table becomes Tables(0). The "Bottom Tab" table filled later
            ' is added after it, so Tables(0) keeps pointing at the top tab rows for the whole
            ' outer loop.
            cmdGetDB.Fill(Ds, "Tables(0)")


            ' One row comes back per bottom tab, so a top tab repeats. Its first row adds the top
            ' tab and all its bottom tabs through the sub-query.
            For Each row As Object In Ds.Tables(0).Rows
                For Each col As Object In Ds.Tables(0).Columns

                    ' To check whether the subtabs are added in parent node or not
                    ' Already if the parent node with the name is node added

                    If row(1).ToString = CheckTopTabAdded.ToString Then
                        ' Only the last finished top tab is remembered, so a repeated top tab is
                        ' skipped only while its rows come one after another.
                        Exit For

                    End If

                    ' Get the values form the Database Table With the WebSiteSettings
                    ' Here the Columns are calculated storing the values
                    ' condition if all are same
                    If firstReportID = String.Empty Then
                        firstReportID = row(0)
                    End If

                    With tvwReports.Nodes("Applications Reports").Nodes("WebSiteSettings").Nodes
                        ' The top tab name is both the node key and the text, and the key is used
                        ' to find the node again below.
                        .Add(row(1), row(1), CInt(row(0) - CInt(firstReportID)), CInt(row(0) - CInt(firstReportID))).Tag = row(0)

                    End With


                    ' Condition for check the nodes is added or not are not?

                    If row(2) = String.Empty Then

                        ' An empty bottom tab means a leaf top tab. It keeps its node, and no
                        ' sub-query runs.
                        Exit For

                    End If

                    ' frame the sql statement to get the report name from database table

                    strCmdText = "Select [Report ID],[Report Bottom Tab] from tblPowerReports " &
                                  "where [Report SubCategory]= 'Web Site Settings' AND [Report Category]= 'Applications Reports' AND [Report Type] = '0' " &
                                  "AND [Report Top Tab]= " & dbActiveControl.Quotes(row(1))

                    cmdPowerReportSubcategory = New OleDbCommand(strCmdText, conPowerReports)
                    cmdGetDB = New OleDbDataAdapter(cmdPowerReportSubcategory)
                    ' Fill adds rows to an existing table. The table is reset after the loops, so
                    ' each top tab sees only its own bottom tabs.
                    cmdGetDB.Fill(Ds, "Bottom Tab")

                    For Each rowVirtualSetting As Object In Ds.Tables("Bottom Tab").Rows
                        For Each colVirtualSetting As Object In Ds.Tables("Bottom Tab").Columns

                            ' The parent is found by the top tab name used as its key. Image
                            ' indexes use the same base offset as the top tabs.
                            tvwReports.Nodes("Applications Reports").Nodes("WebSiteSettings").Nodes.Item(row(1)).Nodes.Add(rowVirtualSetting(1), rowVirtualSetting(1), CInt(rowVirtualSetting(0) - CInt(firstReportID)), CInt(rowVirtualSetting(0) - CInt(firstReportID))).Tag = rowVirtualSetting(0)
                            CheckTopTabAdded = row(1)
                            Exit For

                        Next

                    Next

                    ' Resets the data set
                    Ds.Tables("Bottom Tab").Reset()

                    ' This ends the column loop after its first pass, so each top tab row is
                    ' handled once, not once per column.
                    Exit For

                Next

            Next

            'resets the data set
            Ds.Reset()

            'disposing the data adapter 
            cmdPowerReportSubcategory.Dispose()

            'disposing the data adapter
            cmdGetDB.Dispose()

            'frame the sql statement to get the report category
            strCmdText = "Select [Report Subcategory] from tblPowerReports " &
                "where [Report Category] = 'Applications Reports' " &
                "AND [Report Subcategory] = 'ASP.NET Settings' AND " &
                "[Report Type] = '0' GROUP BY [Report Subcategory] ORDER BY [Report Subcategory] DESC"

            'create an instance for  the report category
            Dim cmdPowerReportASPNETSettings = New OleDbCommand(strCmdText, conPowerReports)
            cmdGetDB = New OleDbDataAdapter(cmdPowerReportASPNETSettings)
            cmdGetDB.Fill(Ds)


            'code to add ASP.NET Settings To the TreeView 
            For Each row As Object In Ds.Tables(0).Rows
                For Each col As Object In Ds.Tables(0).Columns
                    ' The key "ASPdotNetSettings" is looked up by name when top tabs are added.
                    tvwReports.Nodes("Applications Reports").Nodes.Add("ASPdotNetSettings", row(col), 46, 46)
                    Exit For
                Next
            Next

            ' resets the data set 
            Ds.Reset()

            'dispose the data adapter 
            cmdPowerReportASPNETSettings.Dispose()

            'dispose the data adapter 
            cmdGetDB.Dispose()


            'frames the query to get the report number and report name 
            strCmdText = "select [Report ID],[Report Top Tab],[Report Bottom Tab] from tblPowerReports " &
                         "where [Report Subcategory]= 'ASP.NET Settings' AND [Report Category]= 'Applications Reports' AND [Report Type] = '0'"

            Dim cmdPowerReportASPdotNETTopTab As New OleDbCommand(strCmdText, conPowerReports)
            cmdGetDB = New OleDbDataAdapter(cmdPowerReportASPdotNETTopTab)
            cmdGetDB.Fill(Ds, "Tables(0)")

            For Each row As Object In Ds.Tables(0).Rows
                For Each col As Object In Ds.Tables(0).Columns

                    ' check whether the reports added in parent node or not

                    If row(1).ToString = CheckTopTabAdded.ToString Then
                        Exit For

                    End If

                    With tvwReports.Nodes("Applications Reports").Nodes("ASPdotNetSettings").Nodes
                        ' firstReportID was set in the Web Site Settings pass, so these image indexes
                        ' are measured from that first ID.
                        .Add(row(1), row(1), CInt(row(0) - CInt(firstReportID)), CInt(row(0) - CInt(firstReportID))).Tag = row(0)

                    End With
                    If row(2) = String.Empty Then
                        Exit For
                    End If

                    'frame the sql stattement to the retrive the report name and report number 
                    strCmdText = "Select [Report ID],[Report Bottom Tab] from tblPowerReports " &
                                 "where [Report SubCategory]= 'ASP.NET Settings' AND [Report Category]= 'Applications Reports' AND [Report Type] = '0' " &
                                 "AND [Report Top Tab]= " & dbActiveControl.Quotes(row(1))

                    'create an instance to the execute the query
                    cmdPowerReportASPdotNETTopTab = New OleDbCommand(strCmdText, conPowerReports)
                    cmdGetDB = New OleDbDataAdapter(cmdPowerReportASPdotNETTopTab)
                    cmdGetDB.Fill(Ds, "Bottom Tab")

                    For Each rowVirtualDirectorySetting As Object In Ds.Tables("Bottom Tab").Rows
                        For Each colVirtualDirectorySetting As Object In Ds.Tables("Bottom Tab").Columns

                            tvwReports.Nodes("Applications Reports").Nodes("ASPdotNetSettings").Nodes.Item(row(1)).Nodes.Add(rowVirtualDirectorySetting(1), rowVirtualDirectorySetting(1), CInt(rowVirtualDirectorySetting(0) - CInt(firstReportID)), CInt(rowVirtualDirectorySetting(0) - CInt(firstReportID))).Tag = rowVirtualDirectorySetting(0)
                            CheckTopTabAdded = row(1)
                            Exit For

                        Next

                    Next

                    ' Resets the data set
                    Ds.Tables("Bottom Tab").Reset()

                    Exit For
                Next
            Next

            'resets the data set
            Ds.Reset()

            'dispose the data adapter
            cmdPowerReportASPdotNETTopTab.Dispose()

            'dispose the data adapter
            cmdGetDB.Dispose()


            '           Expand the template node
            tvwReports.Nodes("Applications Reports").Expand()

            mVariables.CloseConnection(conPowerReports)

            'set cursor back to normal
            Cursor.Current = Cursors.Default

        Catch ex As Exception
            ' Any failure stops the build with the tree partly filled. The cursor is reset here as
            ' well as on the success path.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            mVariables.CloseConnection(conPowerReports)
            Cursor.Current = Cursors.Default
        End Try
    End Sub

End Class
