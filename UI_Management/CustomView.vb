' Modal dialog that collects an export folder and file name, with the time-stamped export option
' checked by default. The OK button stays disabled while the file name box is empty; this is
' rechecked on every edit and once on load. OK and Cancel set DialogResult, which closes a dialog
' shown with ShowDialog and hands the choice back to the caller.
Imports System.Windows.Forms
Public Class CustomView

#Region "Variables"
#End Region

#Region "Constructors"

    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Must follow InitializeComponent, which creates the checkbox this sets.
        LoadExportwindow()
    End Sub

#End Region
    ''' <summary>
    ''' This Function loads the export window and checks the time-stamped export option
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadExportwindow()
        Try
            chkTimestampedexport.CheckState = CheckState.Checked
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fd As New System.Windows.Forms.FolderBrowserDialog
        Try
            fd.Description = "Select the destination folder to export the data"
            Dim ret As DialogResult = fd.ShowDialog
            ' Only an OK result copies the path; Cancel leaves any earlier path text untouched.
            If ret = System.Windows.Forms.DialogResult.OK Then
                If Not fd.SelectedPath Is Nothing Then
                    Me.txtexportpath.Text = fd.SelectedPath
                End If

            End If
        Catch ex As Exception

        Finally
            ' Dispose sits in Finally so the dialog is released even when ShowDialog throws.
            fd.Dispose()
        End Try
    End Sub

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub txtfilename_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfilename.TextChanged
        If Me.txtfilename.TextLength = 0 Then
            cmdOk.Enabled = False
        Else
            cmdOk.Enabled = True
        End If
    End Sub

    Private Sub lblExportDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblExportDescription.Click

    End Sub

    Private Sub CustomView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs the check once so the OK button's starting state matches the file name box's
        ' initial text.
        txtfilename_TextChanged(Me, System.EventArgs.Empty)
    End Sub
End Class
