Imports System.IO

''' <summary>
''' Lists the reports that the analyzer knows for the current product, with their categories,
''' the lines removed before comparing and the key columns, as applicationsettings.xml holds them.
''' </summary>
Public Class ReportList
    Inherits Form
    Friend WithEvents ReportGrid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells}

    Public Sub New()
        Text = "Report List - " & Product
        ClientSize = New Size(640, 400)
        Controls.Add(ReportGrid)
        Dim settingsFile As String = Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")
        Dim settings As New DataSet
        If File.Exists(settingsFile) Then settings.ReadXml(settingsFile)
        If Product IsNot Nothing AndAlso settings.Tables.Contains(Product) Then ReportGrid.DataSource = settings.Tables(Product)
    End Sub
End Class
