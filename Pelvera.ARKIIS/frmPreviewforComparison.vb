' Shows a page in an embedded browser and lets toolbar buttons open the browser's print, page
' setup, save-as and print preview dialogs. The constructor stores the address, and OnLoad
' navigates to it when the form first loads.
Imports Pelvera.Office.Application.Logging

Public Class frmPreviewforComparison
    Private _url As String

    Private Sub PrintToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrintToolStripButton.Click
        previewBrowser.ShowPrintDialog()
    End Sub

    Private Sub PageSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PageSetup.Click
        previewBrowser.ShowPageSetupDialog()
    End Sub


    Private Sub SaveToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveToolStripButton.Click
        previewBrowser.ShowSaveAsDialog()
    End Sub

    Private Sub Properties_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Properties.Click
        previewBrowser.ShowPrintPreviewDialog()
    End Sub

    '''<summary>
    '''Event OnLoad of Report Viewer Form.
    '''</summary>
    Protected Overloads Overrides Sub OnLoad(ByVal e As EventArgs)
        Try
            ' New Uri throws if the stored address is null or not absolute, so a bad address is
            ' only logged and the form stays blank.
            Me.previewBrowser.Navigate(New Uri(_url))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPreviewforComparison", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Running the base OnLoad in Finally raises the Load event even when navigation fails.
            MyBase.OnLoad(e)
        End Try
    End Sub

    Public Sub New(ByVal url As String)
        Me.InitializeComponent()
        Me._url = url
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As EventArgs)
        previewBrowser.ShowPrintPreviewDialog()

    End Sub

End Class
