Partial Public Class Common

    ''' <summary>
    ''' The [Report Type] code of custom reports in the saved-filter tables, as 002
    ''' frmEditCustomReports hands it to DataBase.DeleteFilterCriteria (the same code as
    ''' CustomReportValue in 003 frmSchedule).
    ''' </summary>
    Public Enum ReportType
        CustomReports = 3
    End Enum

End Class
