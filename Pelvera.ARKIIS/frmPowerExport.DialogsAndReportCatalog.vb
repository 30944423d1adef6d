' Handles the dialog buttons of a multi-step export wizard and seeds the report catalog in the
' global Access database. At Step 2, the add-site button opens a server connection dialog and, on
' OK, rebuilds the site tree through AddWebSiteorDirectory. Other buttons open dialogs for
' credentials, advanced schedule options and month selection, and the chosen months are kept in
' selectedMonths. ShowWebSiteReports seeds tblPowerReports through InsertValues when that table is
' empty and custom reports are not in use, then fills the report tree according to the first
' MainForm report flag that is set. InsertValues writes its rows to two tables under one
' transaction.
Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging
Imports Microsoft.Web.Administration
Imports System.IO.File
Imports System.IO.Stream
Imports Microsoft.Win32
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ApplicationScheduler.Common

Imports System.ServiceProcess
Imports Pelvera.ARKIIS.UIManagement

Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Invokes the ConnectServer form if Step 2 and continues with AddWebSiteorDirectory method
    ''' </summary>
    Private Sub cmdAddSiteorDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddSiteorDirectory.Click
        Dim iServerCount As Integer
        Dim prevCount As Integer
        Dim newServerList As New ConnectServer
        Dim dbObj As New Common.DataBase
        Try
            ' When IsSpaceClick is set, this click is used up and the flag is cleared, so only the
            ' next click does the work.
            If IsSpaceClick = True Then
                IsSpaceClick = False
                Exit Sub
            End If

            ' The button acts only while the wizard label reads "Step 2"; on any other step the
            ' click does nothing.
            If lblCount.Text = "Step 2" Then
                Cursor.Current = Cursors.WaitCursor
                prevCount = tvwWebSiteCollection.Nodes.Count
                newServerList.ShowDialog()
                If newServerList.DialogResult = Windows.Forms.DialogResult.OK Then
                    iServerCount = dbObj.NumberOfRecords("Select Count(*) from tblServerList", "IISGlobalDatabase.mdb")
                    ' The tree is cleared before AddWebSiteorDirectory runs, so it is rebuilt from
                    ' the current server list instead of having new nodes added after the old
                    ' ones.
                    tvwWebSiteCollection.Nodes.Clear()
                    AddWebSiteorDirectory()
                End If
            End If
        Catch ex As Exception
            ' As in the other handlers, the exception is logged under the current method name and
            ' not rethrown, so a failure never reaches the user as an error.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            ' The Finally block runs on both paths, so the wait cursor is always reset even when
            ' the dialog or the count query throws.
            newServerList = Nothing
            dbObj = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub cmdTaskCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Closes the form, and any exception raised while closing is logged.
            Close()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Takes you to the next window where you can enter administrative credentials.
    ''' </summary>
    Private Sub cmdPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPassword.Click
        Try
            ' The Run As text is copied to the shared frmPassword instance before it is shown as a
            ' modal dialog, so the credentials window opens with the current account name.
            frmPassword.RunAS = txtRunAs.Text
            frmPassword.ShowDialog()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Setting the additional options based on the user requirments
    ''' </summary>
    Private Sub cmdAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvanced.Click
        Try
            ' The current AdvancedScheduleDetails object is passed to the dialog's constructor,
            ' and Using disposes the dialog once ShowDialog returns.
            Dim advancedOptions As New frmAdvancedscheduleOptions(AdvancedScheduleDetails)
            Using advancedOptions
                advancedOptions.ShowDialog()
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub pnlSummary_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlSummary.Paint

    End Sub


    ''' <summary>
    ''' Based on the report request the required months data is captured.
    ''' </summary>
    Private Sub cmdSelectMonths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectMonths.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            ' IsEditMode sets only the first constructor argument. The current selectedMonths is
            ' passed in both cases, so the dialog can start from the earlier choice.
            If IsEditMode = True Then
                selectMonthsForm = New frmSelectmonths(True, selectedMonths)
            Else
                selectMonthsForm = New frmSelectmonths(False, selectedMonths)
            End If

            Using selectMonthsForm
                selectMonthsForm.ShowDialog()
                ' selectedMonths is replaced only when the user confirms with OK. Cancelling or
                ' closing the dialog keeps the earlier selection.
                If selectMonthsForm.DialogResult = Windows.Forms.DialogResult.OK Then
                    selectedMonths = selectMonthsForm.ChooosedMonths
                End If
            End Using
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Private Function ShowWebSiteReports() As Boolean
        Dim dbase As New Common.DataBase
        Dim objConnection As OleDbConnection = Nothing
        Dim objCommand As OleDbCommand = Nothing
        Dim UserDetailsSql As String
        Dim _globalDatabase, _applicationPath As String
        _applicationPath = String.Empty
        Dim supportItems As New DBSupport
        _globalDatabase = "IISGlobalDatabase.mdb"
        Dim counter As Integer = 0
        _applicationPath = Product.GetApplicationStartupPath().TrimEnd("\"c) & "\" & _globalDatabase
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Seeding runs only for non-custom reports and only while tblPowerReports has no rows.
            ' If InsertValues rolls back, the table stays empty and the next call tries the seed
            ' again.
            If _isCustomReports = False Then
                UserDetailsSql = "select count(*) from tblPowerReports"
                If dbase.NumberOfRecords(UserDetailsSql, mVariables._globalDatabase) = 0 Then
                    InsertValues(supportItems.ReportTypeCollection, supportItems.WebSiteReportID, supportItems.WebSiteReportCategory, supportItems.WebSiteReportSubCategory, supportItems.WebSiteTopTab, supportItems.WebSiteBottomTab, supportItems.WebSiteFieldName, _
                    supportItems.WebSiteReportsDescription, supportItems.TableName)
                End If
            End If


            ' The flags are checked in a fixed order and the first true one wins. For example, if
            ' IsWebSiteReports and IsCustomReports are both true, only the website tree is shown.
            ' If no flag is set, tvwReports is left as it was.
            If MainForm.IsWebSiteReports = True Then
                ShowWebSitePowerExportTreeview()

            ElseIf MainForm.IsVirtualDirectoryReports = True Then
                ShowVirtualPowerExportTreeview()

            ElseIf MainForm.IsApplicationPoolReports = True Then
                ShowApplicationPoolPowerExportTreeview()

            ElseIf MainForm.IsBuiltinPowerExport = True Then
                ShowBuiltinReportsPowerExportTreeview()

            ElseIf MainForm.IsApplicationsReports = True Then
                ShowApplicationsPowerExportTreeview()

            ElseIf MainForm.IsCustomReports = True Then
                ' The custom-report tree uses the website image list and is then filled by the
                ' DataBase helper.
                tvwReports.ImageList = imgWebSiteReports
                dbase.ShowCustomReports(tvwReports, True, "")
            End If
        Catch ReportException As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name, ReportException.Message)
            Cursor.Current = Cursors.Default
        Finally
            CloseConnection(objConnection)
            supportItems = Nothing
            dbase = Nothing
            If objCommand IsNot Nothing Then
                objCommand = Nothing
            End If
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Inserts the report definitions and their settings into the global database.
    ''' </summary>
    Private Sub InsertValues(ByVal reportType As String(), ByVal reportID As String(), ByVal reportCategory As String(), ByVal reportSubCategory As String(), ByVal reportTopTab As String(), ByVal reportBottomTab As String(), ByVal reportFields As String(), _
ByVal reportDescription As String(), ByVal reportTable As String())
        ' The parameter arrays are parallel: index counter of each one forms a single row. The
        ' loop bound comes from a fresh DBSupport's WebSiteTopTab, not from the arguments, so each
        ' argument array needs at least that many elements. If one is shorter, the out-of-range
        ' error goes to the Catch block and everything is rolled back.
        Dim dataAdapter As OleDbDataAdapter = New OleDbDataAdapter()
        Dim _objConnection As OleDbConnection = Nothing
        Dim transaction As OleDbTransaction = Nothing
        Dim _globalDatabase, _applicationPath As String
        Dim Dbase As New Common.DataBase
        Dim supportItems As New DBSupport
        Dim counter As Integer
        Try
            Cursor.Current = Cursors.WaitCursor
            _globalDatabase = "IISGlobalDatabase.mdb"
            _applicationPath = Product.GetApplicationStartupPath().TrimEnd("\"c) & "\" & _globalDatabase
            ' The inserts are wrapped in a transaction, so if one fails partway, the rows
            ' already written are rolled back.
            Dbase.OpenConnection(_objConnection, _applicationPath)
            ' Both insert loops run under this single transaction, so tblPowerReports and
            ' tblPowerReportSettings are committed together or not at all.
            transaction = _objConnection.BeginTransaction()
            ' Example: if WebSiteTopTab has 5 entries, UBound is 4, counter runs from 0 to 4, and
            ' five rows go into each table.
            For counter = 0 To UBound(supportItems.WebSiteTopTab)
                ' Each pass builds a new command on the same connection and transaction. OleDb
                ' binds "?" placeholders by position, not by name, so the Add calls below must
                ' keep the same order as the column list.
                dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblPowerReports]( [Report Type],[Report ID],[Report Category],[Report SubCategory],[Report Top Tab],[Report Bottom Tab],[Report Description]) VALUES (?,?,?,?,?,?,?)", _objConnection, transaction)
                dataAdapter.InsertCommand.Parameters.Add("@Report Type", OleDbType.VarChar, 1024, "Report Type").Value = reportType(counter)
                dataAdapter.InsertCommand.Parameters.Add("@Report ID", OleDbType.VarChar, 1024, "Report ID").Value = reportID(counter)
                dataAdapter.InsertCommand.Parameters.Add("@Report Category", OleDbType.VarChar, 1024, "Report Category").Value = reportCategory(counter)
                dataAdapter.InsertCommand.Parameters.Add("@Report SubCategory", OleDbType.VarChar, 1024, "Report SubCategory").Value = reportSubCategory(counter)
                dataAdapter.InsertCommand.Parameters.Add("@Report Top Tab", OleDbType.VarChar, 1024, "Report Top Tab").Value = reportTopTab(counter)
                dataAdapter.InsertCommand.Parameters.Add("@Report Bottom Tab", OleDbType.VarChar, 1024, "Report Bottom Tab").Value = reportBottomTab(counter)
                dataAdapter.InsertCommand.Parameters.Add("@Report Description", OleDbType.VarChar, 1024, "Report Description").Value = reportDescription(counter)
                dataAdapter.InsertCommand.ExecuteNonQuery()
            Next

            ' The settings rows reuse the same type, ID and tab values as the first loop, and add
            ' the field list and table name. Category, subcategory and description are stored only
            ' in tblPowerReports.
            For counter = 0 To UBound(supportItems.WebSiteTopTab)
                dataAdapter.InsertCommand = New OleDbCommand("INSERT INTO [tblPowerReportSettings]([Report Type],[Report ID],[Report Top Tab],[Report Bottom Tab],[Report Fields],[Report Table]) VALUES (?,?,?,?,?,?)", _objConnection, transaction)
                dataAdapter.InsertCommand.Parameters.Add("@Report Type", OleDbType.VarChar, 1024, "Report Type").Value = reportType(counter)
                dataAdapter.InsertCommand.Parameters.Add("@Report ID", OleDbType.VarChar, 1024, "Report ID").Value = reportID(counter)
                dataAdapter.InsertCommand.Parameters.Add("@Report Top Tab", OleDbType.VarChar, 1024, "Report Top Tab").Value = reportTopTab(counter)
                dataAdapter.InsertCommand.Parameters.Add("@Report Bottom Tab", OleDbType.VarChar, 1024, "Report Bottom Tab").Value = reportBottomTab(counter)
                dataAdapter.InsertCommand.Parameters.Add("@Report Fields", OleDbType.VarChar, 1024, "Report Fields").Value = reportFields(counter)
                dataAdapter.InsertCommand.Parameters.Add("@Report Table", OleDbType.VarChar, 1024, "Report Table").Value = reportTable(counter)
                dataAdapter.InsertCommand.ExecuteNonQuery()
            Next
            ' The commit happens only after both loops finish. Setting transaction to Nothing
            ' afterwards means that if closing the connection throws, the Catch block skips
            ' Rollback on work that is already committed.
            transaction.Commit()
            transaction = Nothing
            Dbase.CloseConnection(_objConnection)
        Catch importException As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", System.Reflection.MethodInfo.GetCurrentMethod.Name & "-Insert Values", importException.Message)
            dataAdapter.Dispose()
            supportItems = Nothing
            ' Rollback undoes every row written so far in both tables, and the connection is
            ' closed afterwards.
            If transaction IsNot Nothing Then transaction.Rollback()
            If _objConnection IsNot Nothing Then Dbase.CloseConnection(_objConnection)
            _objConnection = Nothing
            Cursor.Current = Cursors.Default
        Finally
            ' The Finally block also runs after the Catch block, so the adapter is disposed and
            ' the cursor restored whether the inserts succeed or fail.
            dataAdapter.Dispose()
            supportItems = Nothing
            _objConnection = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub


End Class
