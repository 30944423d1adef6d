' A dialog that collects a folder and file name and then hands an HTML export of a comparison
' report to DataBase.ShowExportandPreview. The constructor stores the report name, the categories
' and the comparison grid, and OnLoad fills in a default Export folder and the report name. The OK
' handler checks the inputs, builds the final path, forwards the stored values unchanged, and
' closes the form. The browse dialog and the file-name key filter shape the inputs before OK reads
' them, and every handler logs its exceptions instead of raising them.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports Pelvera.Office.Application.Logging
Imports System.Data.SqlClient
Imports Pelvera.ARKIIS.Common
Imports System.Windows.Forms
Imports System.Reflection
Imports System
Imports System.IO
Imports Microsoft.VisualBasic


Public Class frmExportForComparison
    ''' <summary>
    ''' These five fields are set once in the constructor and only read in cmdOk_Click, where they
    ''' are passed straight through.
    ''' </summary>
    Dim _reportName As String
    Dim _reportCategory As String
    Dim _comparisonReportCategory As String
    Dim _showCategory As String
    Dim _comparisonGridviewer As DataGridView

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            Dim defPath As String
            defPath = Product.GetApplicationStartupPath()
            ' TrimEnd("\") stops a startup path that ends in a backslash from producing a doubled
            ' separator before "Export".
            If Directory.Exists(Microsoft.VisualBasic.Trim(defPath.TrimEnd("\"c) & "\Export")) = False Then
                Directory.CreateDirectory(Microsoft.VisualBasic.Trim(Product.GetApplicationStartupPath().TrimEnd("\"c) & "\Export"))
            End If
            txtExportLocation.Text = Product.GetApplicationStartupPath().TrimEnd("\"c) & "\Export"
            txtFileName.Text = _reportName
            ' The evaluation edition shows an extra label, so both buttons move down 20 pixels and
            ' the form grows 20 pixels (216 to 236) to keep them visible.
            If Product.EvalType = EvalTypeEnum.EvaluationEdition Then
                lblEvaluationRecords.Visible = True
                cmdOk.Location = New Point(222, 184)
                cmdCancel.Location = New Point(293, 184)
                Me.Height = 236
            Else
                lblEvaluationRecords.Visible = False
                cmdOk.Location = New Point(222, 164)
                cmdCancel.Location = New Point(293, 164)
                Me.Height = 216
            End If
        Catch ExOne As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmExportForComparison", MethodInfo.GetCurrentMethod().Name, ExOne.Message)
        Finally
            ' Calling the base in Finally raises the Load event even when the folder setup above
            ' throws.
            MyBase.OnLoad(e)
        End Try
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try
            Dim defPathFlag As Boolean = False
            Me.Refresh()
            BrowseForFolder.Description = "Select a directory for export"
            ' Seeding SelectedPath opens the dialog at the current location. If the dialog is
            ' cancelled, SelectedPath keeps that seeded value, so the text box is left as it was.
            If txtExportLocation.Text <> String.Empty Then
                BrowseForFolder.SelectedPath = txtExportLocation.Text
            End If
            BrowseForFolder.ShowDialog()
            If BrowseForFolder.SelectedPath <> String.Empty Then
                txtExportLocation.Text = BrowseForFolder.SelectedPath
            End If
        Catch ExOne As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmExportForComparison", MethodInfo.GetCurrentMethod().Name, ExOne.Message)
        End Try
    End Sub
    Public Sub New(ByVal reportName As String, ByVal reportCategory As String, ByVal comparisonReportCategory As String, ByVal showCategory As String, ByVal comparisonGridviewer As DataGridView)
        _reportName = reportName
        _reportCategory = reportCategory
        _comparisonReportCategory = comparisonReportCategory
        _showCategory = showCategory
        _comparisonGridviewer = comparisonGridviewer
        InitializeComponent()
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Dim CommonObj As New DataBase
        Dim exportPath As String = String.Empty
        Dim Currdate As String = String.Empty
        ' Day, hour, minute and second are not zero-padded, so a time of 9:05:07 gives "9.5.7".
        ' The Replace calls turn any "/" or ":" into characters that are allowed in a folder name.
        Currdate = Format(Now, "yyyy-MM-d H.m.s")
        Currdate = Replace(Currdate, "/", "-")
        Currdate = Replace(Currdate, ":", ".")
        Try
            If txtExportLocation.Text <> String.Empty Then
                exportPath = txtExportLocation.Text.Trim
                ' Only the base location has to exist already. A timestamp subfolder beneath it is
                ' created further down when needed.
                If Directory.Exists(Microsoft.VisualBasic.Trim(exportPath.Trim)) = False Then
                    ToolTip1.IsBalloon = True
                    ToolTip1.ToolTipTitle = "Invalid path."
                    ToolTip1.Show("Specify a valid export path.", txtExportLocation, 1)
                    ' The second Show keeps the balloon up for 500 milliseconds. Exit Sub leaves
                    ' the form open so the user can correct the path.
                    ToolTip1.Show("Specify a valid export path.", txtExportLocation, 500)
                    txtExportLocation.Focus()
                    txtExportLocation.SelectAll()
                    Exit Sub
                End If
                ' With the box checked, a location L and a name R give L\<timestamp>\R.htm, and
                ' without it they give L\R.htm.
                If chkExportTimeStamp.Checked = True Then
                    exportPath = exportPath & "\" & Currdate
                Else
                    exportPath = exportPath
                End If
                If txtFileName.Text.Trim <> String.Empty Then
                    ' The folder is created only after the file name is known to be non-blank, so
                    ' a rejected name leaves no empty timestamp folder behind.
                    If Directory.Exists(exportPath) = False Then
                        Directory.CreateDirectory(exportPath)
                    End If
                    exportPath = exportPath & "\" & txtFileName.Text.Trim & ".htm"
                Else
                    ToolTip1.IsBalloon = True
                    ToolTip1.ToolTipTitle = "Invalid file name."
                    ToolTip1.Show("Specify a valid file name.", txtFileName, 1)
                    ToolTip1.Show("Specify a valid file name.", txtFileName, 500)
                    txtFileName.Focus()
                    Exit Sub
                End If
                ' The wait cursor is reset and the form closed only when the export call returns
                ' normally. On an exception the Catch logs it and the form stays open.
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                CommonObj.ShowExportandPreview(exportPath.Trim, _reportName, _reportCategory, _comparisonReportCategory, _showCategory, _comparisonGridviewer, False)
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Me.Close()
                Exit Sub
            Else
                ToolTip1.IsBalloon = True
                ToolTip1.ToolTipTitle = "Specify a valid export path."
                ToolTip1.Show("Specify a valid export path.", txtExportLocation, 1)
                ToolTip1.Show("Specify a valid export path.", txtExportLocation, 500)
                txtExportLocation.Focus()
                Exit Sub
            End If

        Catch ExOne As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmExportForComparison", MethodInfo.GetCurrentMethod().Name, ExOne.Message)
        Finally
            CommonObj = Nothing
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            Me.Close()
        Catch ExOne As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmExportForComparison", MethodInfo.GetCurrentMethod().Name, ExOne.Message)
        End Try
    End Sub
    Private Sub txtFileName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFileName.KeyPress
        Try
            ' Only ASCII letters, digits, space, hyphen, underscore and backspace are accepted.
            ' Any other key shows the balloon and is swallowed by setting KeyChar to Chr(0).
            If (e.KeyChar >= "0"c And e.KeyChar <= "9"c) Or (e.KeyChar = vbBack) Or (e.KeyChar = " ") Or (e.KeyChar = "-") Or (e.KeyChar = "_") Or (e.KeyChar >= "A"c And e.KeyChar <= "Z"c) Or (e.KeyChar >= "a"c And e.KeyChar <= "z"c) Then
                ' A space is refused only while the box holds no non-blank text, which blocks a
                ' name that starts with spaces.
                If e.KeyChar = " " Then
                    If txtFileName.Text.Trim = String.Empty Then
                        Beep()
                        txtFileName.Focus()
                        e.KeyChar = Chr(0)
                    End If
                End If
            Else
                ToolTip1.IsBalloon = True
                ToolTip1.ToolTipTitle = "The group name cannot contain the invalid character."
                ToolTip1.Show(" \, ?, ;, :, @, &, =, +, $, ,, |, <, >, *", txtFileName, 1)
                ToolTip1.Show(" \, ?, ;, :, @, &, =, +, $, ,, |, <, >, *", txtFileName, 500)
                txtFileName.Focus()
                e.KeyChar = Chr(0)
                Exit Sub
            End If
        Catch ExOne As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmCreateFavoriteGroup", MethodInfo.GetCurrentMethod().Name, ExOne.Message)
        End Try
    End Sub
End Class
