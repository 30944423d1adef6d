Partial Public Class Common

    ''' <summary>
    ''' The [Report Type] code of custom reports in the saved-filter tables, as Pelvera.ARKIIS
    ''' frmEditCustomReports hands it to DataBase.DeleteFilterCriteria (the same code as
    ''' CustomReportValue in ARKIISTaskRunner frmSchedule).
    ''' </summary>
    Public Enum ReportType
        CustomReports = 3
    End Enum

End Class
