''' <summary>
''' One comparison of one report: its reference file, the compared folders and files, the result
''' file and the Added / Deleted / Modified tables read from it, with the filter applied to them.
''' </summary>
Public Class ReportSelectionInfo
    Private _targetFolder As New List(Of String)
    Private _referenceFile As New List(Of String)

    Public Property AbsoluteReport As String
    Public Property AbsoluteReferenceFile As String
    Public Property AbsoluteTargetFile As String
    Public Property Productname As String
    Public Property CompareResource As String
    Public Property ApplicationUACPath As String
    Public Property Iscanceled As Boolean
    Public Property IsHorizontalView As Boolean
    Public Property IsExtraColumnNeeded As Boolean
    Public Property IsCompareAll As Boolean
    Public Property GetOutputfile As String
    Public Property TotalReferenceRecordProcessed As Long
    Public Property TotalTargetRecordProcessed As Long
    Public Property QueryToAddedRecords As String
    Public Property QueryToDeletedRecords As String
    Public Property QueryToModifiedRecords As String
    Public Property ComparedDataset As New DataSet
    Public Property filterDataset As New DataSet
    Public Property SummaryDataTable As New DataTable
    Public Property UniqueKeyList As New List(Of String)

    Public Function GetTargetFolder() As List(Of String)
        Return _targetFolder
    End Function

    Public Sub SetTargetFolder(ByVal folders As List(Of String))
        _targetFolder = New List(Of String)(folders)
    End Sub

    Public Function GetReferenceFile() As List(Of String)
        Return _referenceFile
    End Function

    Public Sub SetReferenceFile(ByVal files As List(Of String))
        _referenceFile = New List(Of String)(files)
    End Sub
End Class
