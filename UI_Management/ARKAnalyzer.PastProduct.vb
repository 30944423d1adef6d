' Writes the stored past product value back into applicationsettings.xml beside the executable,
' changing nothing when the file, the Product table or its LastusedProduct column is absent.
Imports ARK_Data_Management
Imports System.IO
Imports System.Data
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class ARKAnalyzer
    Implements ARK_Data_Management.TrackFilterClass

#Region "Functions"
    Public Sub ResetPastProduct()
        Dim dsAppSettings As New DataSet
        Try
            If System.IO.File.Exists(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")) = True Then
                dsAppSettings.ReadXml(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml"))

                If dsAppSettings.Tables.Contains("Product") Then
                    If dsAppSettings.Tables("Product").Columns.Contains("LastusedProduct") Then
                        ' Overwrites the first cell of the first Product row; an empty table
                        ' throws here, the empty Catch swallows it, and nothing is written.
                        dsAppSettings.Tables("Product").Rows(0).Item(0) = _PastProduct
                        dsAppSettings.WriteXml(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml"))
                    End If
                End If
            End If
        Catch ex As Exception
        Finally
            ' Runs whether reading or writing succeeded or failed.
            dsAppSettings.Dispose()
        End Try
    End Sub
#End Region

End Class
