Imports System.Data.OleDb
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

''' <summary>
''' Chooses the saved (advanced) filter of one report of a Power Export task: the filters saved
''' in SavedFilters.src for ReportID and ReportType, or none. New and Edit open the advanced filter
''' dialog through the Power Export wizard. FilterSelected is the chosen name (empty for none);
''' IspowerexportFilterCancel tells that the dialog was cancelled.
''' </summary>
Public Class frmPowerExportFilter
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Always item 0 of lstFilters, so index 0 means no filter and every SelectedIndex &gt; 0 test
    ''' means a real saved filter was picked.
    ''' </summary>
    Private Const NOFILTER As String = "---No Filter---"
    Public ReportID As String = String.Empty
    Public ReportType As String = String.Empty
    Public AllFields As String()
    ''' <summary>
    ''' Name to preselect on load. A name not in the list makes IndexOf return -1, and the selection
    ''' falls back to index 0, no filter.
    ''' </summary>
    Public EditbyTaskManagerFilter As String = String.Empty
    Public CustomReportName As String = String.Empty
    Public FilterSelected As String = String.Empty
    ''' <summary>
    ''' Set True only in cmdCancel_Click. Load and OK both reset it to False.
    ''' </summary>
    Public IspowerexportFilterCancel As Boolean

    Friend WithEvents lblFilters As New Label With {.Text = "Select the filter to apply to the report:", .Location = New Point(12, 12), .AutoSize = True}
    Friend WithEvents lstFilters As New ListBox With {.Location = New Point(12, 32), .Size = New Size(260, 160)}
    Friend WithEvents cmdNew As New Button With {.Text = "&New...", .Location = New Point(284, 32), .Size = New Size(75, 23)}
    Friend WithEvents cmdEdit As New Button With {.Text = "&Edit...", .Location = New Point(284, 61), .Size = New Size(75, 23)}
    Friend WithEvents cmdOK As New Button With {.Text = "&OK", .Location = New Point(203, 204), .Size = New Size(75, 23)}
    ''' <summary>
    ''' As the form's CancelButton, pressing Escape also clicks this button, so cmdCancel_Click runs
    ''' for Escape too.
    ''' </summary>
    Friend WithEvents cmdCancel As New Button With {.Text = "&Cancel", .Location = New Point(284, 204), .Size = New Size(75, 23), .DialogResult = Windows.Forms.DialogResult.Cancel}

    Public Sub New()
        Me.Text = "Filter"
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False : Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(371, 239)
        Me.Controls.AddRange(New Control() {lblFilters, lstFilters, cmdNew, cmdEdit, cmdOK, cmdCancel})
        Me.AcceptButton = cmdOK : Me.CancelButton = cmdCancel
    End Sub

    Private Sub frmPowerExportFilter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load resets both outputs, so a form shown again does not report the previous choice.
        IspowerexportFilterCancel = False
        FilterSelected = String.Empty
        LoadFilters(EditbyTaskManagerFilter)
    End Sub

    ''' <summary>Lists the report's saved filters and selects selectName (or no filter).</summary>
    Private Sub LoadFilters(ByVal selectName As String)
        Dim db As New DataBase
        Dim connection As OleDbConnection = Nothing
        Dim filters As New DataTable
        Try
            ' The list is cleared and the no-filter item added before the database is opened. A
            ' failed open still leaves a usable list with just that item.
            lstFilters.Items.Clear()
            lstFilters.Items.Add(NOFILTER)
            ' TrimEnd keeps one separator whether or not the startup path ends in a backslash.
            If db.OpenConnection(connection, Product.GetApplicationStartupPath.TrimEnd("\"c) & "\SavedFilters.src") Then
                ' OleDb parameters are bound by position to the ? marks. The two AddWithValue
                ' calls must stay in this order, and their names are ignored.
                Using adapter As New OleDbDataAdapter("Select distinct [Filter Name] from tblSavedFilters where [Report ID] = ? AND [Report Type] = ?", connection)
                    adapter.SelectCommand.Parameters.AddWithValue("@ReportID", If(ReportID, String.Empty))
                    ' Val reads the leading number and CInt converts it: "3" gives 3, "3x" gives
                    ' 3, and an empty ReportType gives 0.
                    adapter.SelectCommand.Parameters.AddWithValue("@ReportType", CInt(Val(ReportType)))
                    adapter.Fill(filters)
                End Using
            End If
            For Each row As DataRow In filters.Rows
                lstFilters.Items.Add(row(0).ToString)
            Next
            ' With items [no filter, "A", "B"], selectName "B" selects index 2, while an empty or
            ' unknown name selects 0.
            lstFilters.SelectedIndex = Math.Max(0, lstFilters.Items.IndexOf(selectName))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExportFilter", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Runs on every path, including a failed open or a query error.
            db.CloseConnection(connection)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first open frmPowerExport, or Nothing. New and Edit then do nothing.
    ''' </summary>
    Private Function PowerExportWizard() As frmPowerExport
        For Each openForm As Form In Application.OpenForms
            If TypeOf openForm Is frmPowerExport Then Return DirectCast(openForm, frmPowerExport)
        Next
        Return Nothing
    End Function

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Dim wizard As frmPowerExport = PowerExportWizard()
        If wizard Is Nothing Then Exit Sub
        ' Cleared before the dialog opens, so a True left over from an earlier dialog cannot
        ' trigger a reload when this one is not saved.
        frmAdvancedFilter.IsFilterSavedForPowerExport = False
        wizard.CreateAdvancedFilterforPowerExport()
        ' Rebuilds the list from the database and selects the filter that was just saved.
        If frmAdvancedFilter.IsFilterSavedForPowerExport Then LoadFilters(frmAdvancedFilter.PowerExportFilterName)
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Dim wizard As frmPowerExport = PowerExportWizard()
        ' Index 0 is the no-filter item and -1 is no selection, so neither can be edited.
        If wizard Is Nothing OrElse lstFilters.SelectedIndex <= 0 Then Exit Sub
        frmAdvancedFilter.IsFilterSavedForPowerExport = False
        wizard.EditAdvancedFilterforPowerExport(CStr(lstFilters.SelectedItem), ReportID, ReportType)
        If frmAdvancedFilter.IsFilterSavedForPowerExport Then LoadFilters(frmAdvancedFilter.PowerExportFilterName)
    End Sub

    Private Sub lstFilters_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFilters.SelectedIndexChanged
        cmdEdit.Enabled = lstFilters.SelectedIndex > 0
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' IIf evaluates both branches. With nothing selected, SelectedItem is Nothing and CStr
        ' gives an empty string, so no error occurs.
        FilterSelected = IIf(lstFilters.SelectedIndex > 0, CStr(lstFilters.SelectedItem), String.Empty)
        IspowerexportFilterCancel = False
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        IspowerexportFilterCancel = True
        Me.Close()
    End Sub
End Class
