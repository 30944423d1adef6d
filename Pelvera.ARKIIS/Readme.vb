' Reads readme.txt from the application's program folder into the text box when the form loads,
' and writes any error from that read to the error log instead of showing it.
Imports System.IO
Imports Pelvera.Office.Application.Logging

Public Class Readme

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    'load the readme file
    Private Sub LoadReadMeFile()
        Dim readMeFilePath As String = String.Empty
        Dim readMeFile As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            readMeFilePath = Pelvera.ARKIIS.Common.Product.GetApplicationProgramFilePath() + "\readme.txt"
            ' A missing file is not treated as an error, so the text box keeps its prior contents
            ' and nothing is logged.
            If File.Exists(readMeFilePath) Then
                readMeFile = New FileStream(readMeFilePath, FileMode.Open, FileAccess.Read)
                reader = New StreamReader(readMeFile)
                Me.txtReadme.Text = reader.ReadToEnd()
                Me.txtReadme.SelectionStart = 0
                readMeFile.Close()
            End If
        Catch ex As Exception
            ' The exception is logged here and not rethrown, so the form still opens.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Readme", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
    'hand the load event and call the above function
    Private Sub Readme_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadReadMeFile()
    End Sub
End Class
