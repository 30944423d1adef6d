Imports ARK_Data_Management

' The members of TrackFilterClass and IProcessingDialog that an implementer does not hold itself.
' Where the class has a method of that name, the interface is led to it; the rest hold a value or
' do nothing, as the empty members of these interfaces in the classes themselves do.

Partial Public Class ARKAnalyzer
    ''' <summary>
    ''' These auto-properties are private, so code reaches them only through a TrackFilterClass or
    ''' IProcessingDialog reference. Each has its own backing field, and reads give Nothing or False
    ''' until something assigns it.
    ''' </summary>
    Private Property TrackFilter_TargetFolders As List(Of String) Implements TrackFilterClass.TargetFolders
    Private Property TrackFilter_TargetFilesList As List(Of String) Implements TrackFilterClass.TargetFilesList
    Private Property TrackFilter_OutputFile As String Implements TrackFilterClass.OutputFile
    Private Property TrackFilter_targetfile As String Implements TrackFilterClass.targetfile
    Private Property TrackFilter_referenceFile As String Implements TrackFilterClass.referenceFile
    Private Property TrackFilter_filterdataset As DataSet Implements TrackFilterClass.filterdataset
    Private Property TrackFilter_blnFilterApplied As Boolean Implements TrackFilterClass.blnFilterApplied
    Private Property TrackFilter_blnClearFilterApplied As Boolean Implements TrackFilterClass.blnClearFilterApplied
    Private Property ProcessingDialog_ReportSelectionInfoObject As Object Implements IProcessingDialog.ReportSelectionInfoObject
    Private Property ProcessingDialog_Setcondition As Boolean Implements IProcessingDialog.Setcondition

    ''' <summary>
    ''' A call through the interface returns at once and changes nothing on this class.
    ''' </summary>
    Private Sub TrackFilter_LoadTrackFilterFields() Implements TrackFilterClass.LoadTrackFilterFields
    End Sub

    Private Sub TrackFilter_ApplyTrackFilterToAnalyzerWindow() Implements TrackFilterClass.ApplyTrackFilterToAnalyzerWindow
    End Sub

    ''' <summary>
    ''' Callers going through the interface get Nothing here, not an empty string, so they need to
    ''' test for Nothing before using the query text.
    ''' </summary>
    Private Function TrackFilter_GetTrackFilterQuery(ByVal selectedField As String, ByVal selectedOperator As String, ByVal userValueToFilter As String) As String Implements TrackFilterClass.GetTrackFilterQuery
        Return Nothing
    End Function

    Private Sub TrackFilter_FilterStart(Optional ByVal sourceModule As Object = Nothing) Implements TrackFilterClass.FilterStart
        ' The optional argument is passed on unchanged, so an interface call without one reaches
        ' FilterStart with Nothing.
        FilterStart(sourceModule)
    End Sub

    Private Sub TrackFilter_ProcessToFilterDataset(ByVal selectedField As String, ByVal selectedOperator As String, ByVal userValueToFilter As String) Implements TrackFilterClass.ProcessToFilterDataset
        ' All three filter arguments are forwarded in the same order. The interface call therefore
        ' behaves exactly like calling ProcessToFilterDataset directly.
        ProcessToFilterDataset(selectedField, selectedOperator, userValueToFilter)
    End Sub

    ''' <summary>
    ''' sourceModule is handed on as received. A reassignment made inside StartProcess reaches the
    ''' interface caller only if StartProcess also takes the argument ByRef.
    ''' </summary>
    Private Sub ProcessingDialog_StartProcess(ByRef sourceModule As ReportStorageInfo, ByVal objReportSelectionInfo As ReportSelectionInfo) Implements IProcessingDialog.StartProcess
        StartProcess(sourceModule, objReportSelectionInfo)
    End Sub

    Private Sub ProcessingDialog_StartProcess_DirectExport(ByRef sourceModule As ReportStorageInfo, ByVal objReportSelectionInfo As ReportSelectionInfo) Implements IProcessingDialog.StartProcess_DirectExport
        StartProcess_DirectExport(sourceModule, objReportSelectionInfo)
    End Sub
End Class

Partial Public Class AnalyzerWindowfrm
    ''' <summary>
    ''' Each of these flags has storage of its own, kept apart from any similarly named field on the
    ''' form.
    ''' </summary>
    Private Property TrackFilter_blnFilterApplied As Boolean Implements TrackFilterClass.blnFilterApplied
    Private Property TrackFilter_blnClearFilterApplied As Boolean Implements TrackFilterClass.blnClearFilterApplied
    Private Property ProcessingDialog_Setcondition As Boolean Implements IProcessingDialog.Setcondition

    ''' <summary>
    ''' Both accessors go through the form's ReportSelectionInfoObject. A value set through the
    ''' interface is therefore the same one the form reads, and the reverse also holds.
    ''' </summary>
    Private Property ProcessingDialog_ReportSelectionInfoObject As Object Implements IProcessingDialog.ReportSelectionInfoObject
        Get
            Return ReportSelectionInfoObject
        End Get
        Set(ByVal value As Object)
            ReportSelectionInfoObject = value
        End Set
    End Property
End Class

Partial Public Class Filter
    ''' <summary>
    ''' The values are held only here and are read back through the interface. Nothing else in this
    ''' class uses them.
    ''' </summary>
    Private Property TrackFilter_TargetFolders As List(Of String) Implements TrackFilterClass.TargetFolders
    Private Property TrackFilter_TargetFilesList As List(Of String) Implements TrackFilterClass.TargetFilesList
    Private Property TrackFilter_OutputFile As String Implements TrackFilterClass.OutputFile
    Private Property TrackFilter_targetfile As String Implements TrackFilterClass.targetfile
    Private Property TrackFilter_referenceFile As String Implements TrackFilterClass.referenceFile
    Private Property TrackFilter_filterdataset As DataSet Implements TrackFilterClass.filterdataset

    ''' <summary>
    ''' This is empty, like its counterpart on ARKAnalyzer, so loading the fields through the
    ''' interface does nothing for a Filter.
    ''' </summary>
    Private Sub TrackFilter_LoadTrackFilterFields() Implements TrackFilterClass.LoadTrackFilterFields
    End Sub

    Private Sub TrackFilter_ApplyTrackFilterToAnalyzerWindow() Implements TrackFilterClass.ApplyTrackFilterToAnalyzerWindow
    End Sub

    ''' <summary>
    ''' This always returns Nothing, whatever field, operator or value is passed in.
    ''' </summary>
    Private Function TrackFilter_GetTrackFilterQuery(ByVal selectedField As String, ByVal selectedOperator As String, ByVal userValueToFilter As String) As String Implements TrackFilterClass.GetTrackFilterQuery
        Return Nothing
    End Function
End Class

Partial Public Class CompareWizard
    ''' <summary>
    ''' The interface call is forwarded to the wizard's own ProcessStart. Whatever that method does
    ''' on start therefore runs for dialog-driven calls too.
    ''' </summary>
    Private Sub ProcessingDialog_ProcessStart() Implements IProcessingDialog.ProcessStart
        ProcessStart()
    End Sub

    ''' <summary>
    ''' This is forwarded the same way as on ARKAnalyzer, and sourceModule is passed on as received.
    ''' </summary>
    Private Sub ProcessingDialog_StartProcess_DirectExport(ByRef sourceModule As ReportStorageInfo, ByVal objReportSelectionInfo As ReportSelectionInfo) Implements IProcessingDialog.StartProcess_DirectExport
        StartProcess_DirectExport(sourceModule, objReportSelectionInfo)
    End Sub
End Class
