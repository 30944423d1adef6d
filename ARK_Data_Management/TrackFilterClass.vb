''' <summary>
''' A window or dialog that takes part in filtering compared results: the analyzer window holds the
''' compared files and the filtered data, the filter dialog tells whether a filter was applied or
''' cleared.
''' </summary>
Public Interface TrackFilterClass
    Property TargetFolders As List(Of String)
    Property TargetFilesList As List(Of String)
    Property OutputFile As String
    Property targetfile As String
    Property referenceFile As String
    Property filterdataset As DataSet
    Property blnFilterApplied As Boolean
    Property blnClearFilterApplied As Boolean
    Sub LoadTrackFilterFields()
    Sub ApplyTrackFilterToAnalyzerWindow()
    Sub FilterStart(Optional ByVal sourceModule As Object = Nothing)
    Function GetTrackFilterQuery(ByVal selectedField As String, ByVal selectedOperator As String, ByVal userValueToFilter As String) As String
    Sub ProcessToFilterDataset(ByVal selectedField As String, ByVal selectedOperator As String, ByVal userValueToFilter As String)
End Interface
