''' <summary>
''' A form or class that runs a comparison when the process status window starts it.
''' </summary>
Public Interface IProcessingDialog
    Property ReportSelectionInfoObject As Object
    Property Setcondition As Boolean
    Sub ProcessStart()
    Sub SelectionProcessStart(ByVal objsource As Object)
    Sub StartProcess(ByRef sourceModule As ReportStorageInfo, ByVal objReportSelectionInfo As ReportSelectionInfo)
    Sub StartProcess_DirectExport(ByRef sourceModule As ReportStorageInfo, ByVal objReportSelectionInfo As ReportSelectionInfo)
End Interface
