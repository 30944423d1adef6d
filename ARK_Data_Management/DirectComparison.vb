''' <summary>
''' Comparison started by a host program instead of the wizard: it registers a report's comparison
''' settings and compares the given reports.
''' </summary>
Public Interface DirectComparison
    Sub StartComparison(ByRef sourceModule As ReportStorageInfo, ByVal objReportSelectionInfo As ReportSelectionInfo)
    Sub SetReportInfo(ByVal Lines_To_Remove As Long, ByVal Reportname As String, ByVal primarykey As List(Of String), ByVal Appdatapath As String, Optional ByVal Productname As String = "CUSTOM", Optional ByVal RootNodeName As String = "User-Defined", Optional ByVal subNodeName As String = "Custom Reports")
End Interface
