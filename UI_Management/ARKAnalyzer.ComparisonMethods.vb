' Runs report comparisons for a caller that passes the report, reference file, target file,
' product and view options as optional arguments, and returns the resulting DataSet through a
' ByRef parameter. Each comparison method copies those arguments into the shared
' objreportSelectionInfo and objreportStorageInfo fields and hands them to a CompareWizard that is
' hidden rather than shown. It then reads them back, keeps the wizard in objCompareModule and
' calls CompareARKIISData or CompareArchiveData once a report has been stored. CompareReportsOnly
' first sets the application data path, prepares the error log writer and calls LoadDatas.
' CompareReports_WithFormatting sends its result through FormatComparedPath, which uses
' StorePathOnly to cut the first column of the first three tables down to bare file names. Every
' method here logs exceptions through ErrorLog.ActiveErrorLogWriter instead of rethrowing them.
Imports Pelvera.ReportAnalyzer
Imports ARK_Data_Management
Imports System.Security.Permissions
Imports Pelvera.ReportAnalyzer.TestArchive
Imports System.IO
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Partial Public Class ARKAnalyzer
    Implements TrackFilterClass
    Implements IProcessingDialog
    Implements DirectComparison
#Region "Variables"
    ''*******************************************************************************************
    ''  Report Selection info object for each report to be compared.
    ''*******************************************************************************************
    ''*******************************************************************************************
    'Array list to store all the selected report for comparison.
    ''*******************************************************************************************
#End Region


#Region "Comparison methods"


    ''' <summary>
    ''' Copies the comparison arguments into the shared selection and storage fields, routes them
    ''' through a hidden CompareWizard and runs CompareARKIISData, handing the result back through
    ''' the ByRef Compareddataset. With no product it only shows a message box, and on an exception
    ''' the dataset argument keeps whatever value the caller passed in.
    ''' </summary>
    Private Sub CompareReportsOnly_orginal_27_4_2010(Optional ByVal Tocomparereport As String = Nothing, Optional ByVal Tocomparereferencefile As String = Nothing, _
                                       Optional ByVal TocompareTargetfile As String = Nothing, _
                                       Optional ByVal currentproduct As String = Nothing, _
                                       Optional ByVal ToComparedResource As String = "", _
                                       Optional ByVal Horizontalview As Boolean = True, _
                                       Optional ByVal NeedExtraColumn As Boolean = False, _
                                       Optional ByVal ISCustomized As Boolean = False, _
                                       Optional ByRef Compareddataset As DataSet = Nothing, _
    Optional objComparisonWizard As CompareWizard = Nothing)
        ' Everything, the message box branch included, sits inside the Try, so an exception from
        ' the wizard or the comparison is logged and never reaches the caller.
        Try
            ''*******************************************************************************
            'True show the progress status update in Marquee
            ''*******************************************************************************
            statusUpdaterObject.MarqueeStyle = True
            ' A new list is made on every call, so results kept from an earlier comparison on this
            ' instance are dropped before the new one starts.
            storedComparedResult = New List(Of ReportSelectionInfo)
            ' When a product is given, the wizard's selection object is replaced by
            ' objreportSelectionInfo a few lines below, so the comparison never works on this
            ' fresh instance; it stays on the wizard only when Product is Nothing.
            Dim newSelectionInfo As New ReportSelectionInfo
            ' A caller may pass its own wizard so the same instance is reused across calls;
            ' otherwise a new one is made just for this call.
            If objComparisonWizard Is Nothing Then
                objComparisonWizard = New CompareWizard  '//Comparewizard class is shared normal or comparison wizard.
            End If
            objComparisonWizard.ReportSelectionInfoObject = newSelectionInfo
            ' Product is set before it is checked, so it holds the caller's value, Nothing
            ' included, even when the method stops at the message box.
            Product = currentproduct
            If Product IsNot Nothing Then
                ''*********************************************************************************************************
                '   Set the default report information to be compared and stored to report storage information & 
                '   report selection information 
                ''*********************************************************************************************************

                objreportSelectionInfo.AbsoluteReport = Tocomparereport
                ' Nothing in this method removes entries from StoreReport, so each call that
                ' reaches this line appends one more report path to whatever earlier calls left
                ' there.
                objreportStorageInfo.StoreReport.Add(Tocomparereport)
                ' The storage object's AbsoluteReport mirrors the selection object's. It is the
                ' value the check before the comparison tests, so a call with Tocomparereport =
                ' Nothing leaves it Nothing and the comparison is skipped.
                objreportStorageInfo.AbsoluteReport = Tocomparereport
                ' Reference file, resource and the two layout flags are stored on the selection
                ' object only; the storage object gets just the report and product name.
                objreportSelectionInfo.AbsoluteReferenceFile = Tocomparereferencefile
                objreportSelectionInfo.CompareResource = ToComparedResource
                objreportSelectionInfo.IsHorizontalView = Horizontalview
                objreportSelectionInfo.IsExtraColumnNeeded = NeedExtraColumn
                objreportSelectionInfo.Productname = currentproduct
                objreportStorageInfo.Productname = currentproduct
                newSelectionInfo.Productname = currentproduct

                ''*********************************************************************************************************
                'Set the Target file
                ''*********************************************************************************************************
                objreportSelectionInfo.AbsoluteTargetFile = TocompareTargetfile

                ''*********************************************************************************************************
                ' Assign values for main module
                ''*********************************************************************************************************
                objComparisonWizard.ReportSelectionInfoObject = objreportSelectionInfo
                ' Both objects are handed to the wizard before Hide and read back after it, so the
                ' wizard sees the values set above.
                objComparisonWizard.objReportStorageInfo = objreportStorageInfo
                ' Hide is called instead of showing the wizard, so no wizard window is presented
                ' on this path.
                objComparisonWizard.Hide()
                ' The fields are reassigned from the wizard's properties, so the comparison and
                ' the returned dataset use whatever objects the wizard exposes after Hide.
                objreportSelectionInfo = objComparisonWizard.ReportSelectionInfoObject
                objreportStorageInfo = objComparisonWizard.objReportStorageInfo
                ' objCompareModule keeps the wizard after this call returns; the next comparison
                ' call replaces it with its own wizard.
                objCompareModule = objComparisonWizard
                ''*********************************************************************************************************
                'verify whether Storage Report count is greater than 0
                ''*********************************************************************************************************
                If objreportStorageInfo.StoreReport.Count > 0 AndAlso objreportStorageInfo.AbsoluteReport IsNot Nothing Then
                    ' Both conditions must hold: at least one stored report and an AbsoluteReport
                    ' that is not Nothing. Example: Tocomparereport = Nothing gives StoreReport a
                    ' Count of at least 1 but AbsoluteReport Nothing, so this call is skipped.
                    CompareARKIISData(objreportStorageInfo, objreportSelectionInfo)
                End If

                ' Read whether or not the comparison ran, so on a skipped comparison the caller
                ' gets whatever ComparedDataset the shared selection object already held.
                Compareddataset = objreportSelectionInfo.ComparedDataset
            Else
                ' Only a message box is shown: nothing is logged and Compareddataset is left as
                ' the caller passed it.
                MessageBox.Show("Please select a product to compare the reports.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ' In VB, Err.Number and Err.Description carry the caught exception's details. The
            ' exception is not rethrown, so the method returns normally.
            Call ErrorLog.ActiveErrorLogWriter.WriteToLog(Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                                                      Reflection.MethodBase.GetCurrentMethod.Name, Err.Number, Err.Description)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as the method above with one more gate: the comparison runs only when
    ''' ApplicationErrorLogPath is supplied, and that path is stored in _logFileName first.
    ''' </summary>
    Private Sub CompareReportsOnly_orginal_30_4_2010(Optional ByVal Tocomparereport As String = Nothing, Optional ByVal Tocomparereferencefile As String = Nothing, _
                                                              Optional ByVal TocompareTargetfile As String = Nothing, _
                                                              Optional ByVal currentproduct As String = Nothing, _
                                                              Optional ByVal ToComparedResource As String = "", _
                                                              Optional ByVal Horizontalview As Boolean = True, _
                                                              Optional ByVal NeedExtraColumn As Boolean = False, _
                                                              Optional ByVal ISCustomized As Boolean = False, _
                                                              Optional ByRef Compareddataset As DataSet = Nothing, _
                                                             Optional ByVal ApplicationErrorLogPath As String = Nothing, _
    Optional objComparisonWizard As CompareWizard = Nothing)
        Try
            ''*******************************************************************************
            'True show the progress status update in Marquee
            ''*******************************************************************************
            statusUpdaterObject.MarqueeStyle = True
            storedComparedResult = New List(Of ReportSelectionInfo)
            Dim newSelectionInfo As New ReportSelectionInfo
            If objComparisonWizard Is Nothing Then
                objComparisonWizard = New CompareWizard  '//Comparewizard class is shared normal or comparison wizard.
            End If
            objComparisonWizard.ReportSelectionInfoObject = newSelectionInfo
            ' Product is assigned before the log path test, so it changes even when no log path is
            ' given and nothing else happens.
            Product = currentproduct

            ' Parsed as (ApplicationErrorLogPath Is Nothing) = False, so it is true for any path
            ' that is not Nothing, an empty string included; the file's existence is not checked
            ' here.
            If ApplicationErrorLogPath Is Nothing = False Then

                ' _logFileName is set before the product check, so it changes even when the method
                ' then stops at the product message.
                _logFileName = ApplicationErrorLogPath

                ' Product is checked only after the log path passes, so a call missing both gets
                ' just the log entry, not the message box.
                If Product IsNot Nothing Then
                    ''*********************************************************************************************************
                    '   Set the default report information to be compared and stored to report storage information & 
                    '   report selection information 
                    ''*********************************************************************************************************

                    objreportSelectionInfo.AbsoluteReport = Tocomparereport
                    ' As in the method above, each call that reaches here appends one more entry
                    ' to StoreReport.
                    objreportStorageInfo.StoreReport.Add(Tocomparereport)
                    objreportStorageInfo.AbsoluteReport = Tocomparereport
                    objreportSelectionInfo.AbsoluteReferenceFile = Tocomparereferencefile
                    objreportSelectionInfo.CompareResource = ToComparedResource
                    objreportSelectionInfo.IsHorizontalView = Horizontalview
                    objreportSelectionInfo.IsExtraColumnNeeded = NeedExtraColumn
                    objreportSelectionInfo.Productname = currentproduct
                    objreportStorageInfo.Productname = currentproduct
                    newSelectionInfo.Productname = currentproduct

                    ''*********************************************************************************************************
                    'Set the Target file
                    ''*********************************************************************************************************
                    objreportSelectionInfo.AbsoluteTargetFile = TocompareTargetfile

                    ''*********************************************************************************************************
                    ' Assign values for main module
                    ''*********************************************************************************************************
                    objComparisonWizard.ReportSelectionInfoObject = objreportSelectionInfo
                    objComparisonWizard.objReportStorageInfo = objreportStorageInfo
                    objComparisonWizard.Hide()
                    objreportSelectionInfo = objComparisonWizard.ReportSelectionInfoObject
                    objreportStorageInfo = objComparisonWizard.objReportStorageInfo
                    objCompareModule = objComparisonWizard
                    ''*********************************************************************************************************
                    'verify whether Storage Report count is greater than 0
                    ''*********************************************************************************************************
                    If objreportStorageInfo.StoreReport.Count > 0 AndAlso objreportStorageInfo.AbsoluteReport IsNot Nothing Then
                        CompareARKIISData(objreportStorageInfo, objreportSelectionInfo)
                    End If

                    ' Read whether or not the comparison ran, as in the method above.
                    Compareddataset = objreportSelectionInfo.ComparedDataset
                Else
                    MessageBox.Show("Please select a product to compare the reports.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                ' Without a log path nothing is compared and Compareddataset is left untouched. No
                ' exception has been caught at this point, so Err holds whatever state it had
                ' before.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Please provide the error log file path", Reflection.MethodBase.GetCurrentMethod.Name, Err.Number, Err.Description)
            End If

        Catch ex As Exception
            ' Same handling as above: logged, not rethrown, and the ByRef dataset keeps its
            ' incoming value.
            Call ErrorLog.ActiveErrorLogWriter.WriteToLog(Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                                                      Reflection.MethodBase.GetCurrentMethod.Name, Err.Number, Err.Description)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Entry point that also prepares the environment: it stores the application data path, creates
    ''' the product error log writer when the log file is missing and loads data from that path
    ''' before the comparison sequence. Unlike the two methods above, it sets Compareddataset to
    ''' Nothing when the stored-report check fails or an exception occurs.
    ''' </summary>
    Public Sub CompareReportsOnly(Optional ByVal Tocomparereport As String = Nothing, Optional ByVal Tocomparereferencefile As String = Nothing, _
                                            Optional ByVal TocompareTargetfile As String = Nothing, _
                                            Optional ByVal currentproduct As String = Nothing, _
                                            Optional ByVal ToComparedResource As String = "", _
                                            Optional ByVal Horizontalview As Boolean = True, _
                                            Optional ByVal NeedExtraColumn As Boolean = False, _
                                            Optional ByVal ISCustomized As Boolean = False, _
                                            Optional ByRef Compareddataset As DataSet = Nothing, _
                                           Optional ByVal ApplicationErrorLogPath As String = Nothing, _
                                            Optional ByVal ApplicationDataPath As String = Nothing, _
  Optional objComparisonWizard As CompareWizard = Nothing)
        Try
            ' A Nothing argument keeps the _appdatapath left by an earlier call or the field's
            ' starting value, so later calls may omit the path.
            If ApplicationDataPath IsNot Nothing Then
                _appdatapath = ApplicationDataPath
            End If

            ' File.Exists returns False for Nothing or an empty string, so a call without
            ' ApplicationErrorLogPath also goes through InitializeProductErrorLogWriter. The
            ' writer is set up from _appdatapath, not from the log path passed in.
            If Not System.IO.File.Exists(ApplicationErrorLogPath) Then
                ' When setup is installed, the file existence is verified and it is created during installation
                InitializeProductErrorLogWriter(_appdatapath)
            End If

            ' LoadDatas runs before any argument is checked, so it runs even when the log path or
            ' product is missing and the method then stops early.
            LoadDatas(_appdatapath)

            ''*******************************************************************************
            'True show the progress status update in Marquee
            ''*******************************************************************************
            statusUpdaterObject.MarqueeStyle = True
            ' Reset after the log writer setup and LoadDatas, and before any argument is checked.
            storedComparedResult = New List(Of ReportSelectionInfo)
            Dim newSelectionInfo As New ReportSelectionInfo
            If objComparisonWizard Is Nothing Then
                objComparisonWizard = New CompareWizard  '//Comparewizard class is shared normal or comparison wizard.
            End If
            objComparisonWizard.ReportSelectionInfoObject = newSelectionInfo
            ' Set before both checks below, so Product takes the caller's value even when the log
            ' path is missing.
            Product = currentproduct

            ' Same (x Is Nothing) = False test as above: any path that is not Nothing passes, and
            ' only then is it stored in _logFileName.
            If ApplicationErrorLogPath Is Nothing = False Then

                _logFileName = ApplicationErrorLogPath

                If Product IsNot Nothing Then
                    ''*********************************************************************************************************
                    '   Set the default report information to be compared and stored to report storage information & 
                    '   report selection information 
                    ''*********************************************************************************************************

                    objreportSelectionInfo.AbsoluteReport = Tocomparereport
                    objreportStorageInfo.StoreReport.Add(Tocomparereport)
                    objreportStorageInfo.AbsoluteReport = Tocomparereport
                    objreportSelectionInfo.AbsoluteReferenceFile = Tocomparereferencefile
                    objreportSelectionInfo.CompareResource = ToComparedResource
                    objreportSelectionInfo.IsHorizontalView = Horizontalview
                    objreportSelectionInfo.IsExtraColumnNeeded = NeedExtraColumn
                    objreportSelectionInfo.Productname = currentproduct
                    ' ApplicationUACPath is filled only in this method, from _appdatapath as
                    ' updated at the start of the call, so the selection object carries the data
                    ' path chosen for this call.
                    objreportSelectionInfo.ApplicationUACPath = _appdatapath
                    objreportStorageInfo.Productname = currentproduct
                    newSelectionInfo.Productname = currentproduct

                    ''*********************************************************************************************************
                    'Set the Target file
                    ''*********************************************************************************************************
                    objreportSelectionInfo.AbsoluteTargetFile = TocompareTargetfile
                    ''*********************************************************************************************************
                    ' Assign values for main module
                    ''*********************************************************************************************************
                    objComparisonWizard.ReportSelectionInfoObject = objreportSelectionInfo
                    objComparisonWizard.objReportStorageInfo = objreportStorageInfo
                    objComparisonWizard.Hide()
                    objreportSelectionInfo = objComparisonWizard.ReportSelectionInfoObject
                    objreportStorageInfo = objComparisonWizard.objReportStorageInfo
                    objCompareModule = objComparisonWizard
                    ''*********************************************************************************************************
                    'verify whether Storage Report count is greater than 0
                    ''*********************************************************************************************************
                    If objreportStorageInfo.StoreReport.Count > 0 AndAlso objreportStorageInfo.AbsoluteReport IsNot Nothing Then

                        CompareARKIISData(objreportStorageInfo, objreportSelectionInfo)

                        ' This is assigned only when a comparison ran. When it was skipped
                        ' the caller receives Nothing.
                        Compareddataset = objreportSelectionInfo.ComparedDataset
                    Else
                        ' Clearing here means a skipped comparison never passes back the
                        ' ComparedDataset that an earlier call left on the shared selection
                        ' object.
                        Compareddataset = Nothing
                    End If
                Else
                    ' With no product the ByRef dataset is not touched, so the caller still sees
                    ' the value it passed in.
                    MessageBox.Show("Please select a product to compare the reports.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                ' This check comes after LoadDatas, the log writer setup and the wizard handover,
                ' so all of those have already run when this branch is taken.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Please provide the error log file path", Reflection.MethodBase.GetCurrentMethod.Name, Err.Number, Err.Description)
            End If

        Catch ex As Exception
            ' Err.Number and Err.Description are filled from the caught exception. The
            ' exception is logged and the caller receives Nothing, so no earlier dataset passes
            ' for the result of this call.
            Call ErrorLog.ActiveErrorLogWriter.WriteToLog(Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                                                      Reflection.MethodBase.GetCurrentMethod.Name, Err.Number, Err.Description)
            Compareddataset = Nothing
        Finally

        End Try
    End Sub
    ''*******************************************************************************
    'Put Comparison Data in to Archive and Return the Archive File Accordingly
    ''*******************************************************************************
    Public Sub CompareReports_WithFormatting(Optional ByVal Tocomparereport As String = Nothing, _
                                            Optional ByVal Tocomparereferencefile As String = Nothing, _
                                            Optional ByVal TocompareTargetfile As String = Nothing, _
                                            Optional ByVal currentproduct As String = Nothing, _
                                            Optional ByVal ToComparedResource As String = "", _
                                            Optional ByVal Horizontalview As Boolean = True, _
                                            Optional ByVal NeedExtraColumn As Boolean = False, _
                                            Optional ByVal ISCustomized As Boolean = False, _
                                            Optional ByRef Compareddataset As DataSet = Nothing, _
  Optional objComparisonWizard As CompareWizard = Nothing)
        ' Unlike CompareReportsOnly, this path takes no log or data path. It runs
        ' CompareArchiveData and then strips directory parts from the result before returning it.
        Try
            ''*******************************************************************************
            'True show the progress status update in Marquee
            ''*******************************************************************************
            statusUpdaterObject.MarqueeStyle = True
            storedComparedResult = New List(Of ReportSelectionInfo)
            Dim newSelectionInfo As New ReportSelectionInfo
            If objComparisonWizard Is Nothing Then
                objComparisonWizard = New CompareWizard  '//Comparewizard class is shared normal or comparison wizard.
            End If
            objComparisonWizard.ReportSelectionInfoObject = newSelectionInfo
            Product = currentproduct
            ' There is no log path gate here; the product check follows straight after the wizard
            ' gets the fresh selection object.
            If Product IsNot Nothing Then
                ''*********************************************************************************************************
                '   Set the default report information to be compared and stored to report storage information & 
                '   report selection information 
                ''*********************************************************************************************************

                objreportSelectionInfo.AbsoluteReport = Tocomparereport
                ' StoreReport grows by one entry here on each call, as in the other comparison
                ' methods.
                objreportStorageInfo.StoreReport.Add(Tocomparereport)
                objreportStorageInfo.AbsoluteReport = Tocomparereport
                objreportSelectionInfo.AbsoluteReferenceFile = Tocomparereferencefile
                objreportSelectionInfo.CompareResource = ToComparedResource
                objreportSelectionInfo.IsHorizontalView = Horizontalview
                objreportSelectionInfo.IsExtraColumnNeeded = NeedExtraColumn
                objreportSelectionInfo.Productname = currentproduct
                objreportStorageInfo.Productname = currentproduct
                newSelectionInfo.Productname = currentproduct

                ''*********************************************************************************************************
                'Set the Target file
                ''*********************************************************************************************************
                objreportSelectionInfo.AbsoluteTargetFile = TocompareTargetfile


                ''*********************************************************************************************************
                ' Assign values for main module
                ''*********************************************************************************************************
                objComparisonWizard.ReportSelectionInfoObject = objreportSelectionInfo
                objComparisonWizard.objReportStorageInfo = objreportStorageInfo
                objComparisonWizard.Hide()
                objreportSelectionInfo = objComparisonWizard.ReportSelectionInfoObject
                objreportStorageInfo = objComparisonWizard.objReportStorageInfo
                objCompareModule = objComparisonWizard
                ''*********************************************************************************************************
                'verify whether Storage Report count is greater than 0
                ''*********************************************************************************************************
                If objreportStorageInfo.StoreReport.Count > 0 AndAlso objreportStorageInfo.AbsoluteReport IsNot Nothing Then
                    ' CompareArchiveData is used here rather than CompareARKIISData, on the
                    ' selection and storage objects read back from the wizard.
                    CompareArchiveData(objreportStorageInfo, objreportSelectionInfo)
                    ' After this the first column of tables 0 to 2 holds bare file names, not full
                    ' paths. When the comparison was skipped the caller receives Nothing.
                    FormatComparedPath(objreportSelectionInfo.ComparedDataset)
                    ' FormatComparedPath catches and logs its own errors, so a dataset whose
                    ' formatting stopped part way is still returned here.
                    Compareddataset = objreportSelectionInfo.ComparedDataset
                Else
                    Compareddataset = Nothing
                End If
            Else
                ' No product: only the message box is shown, and the ByRef dataset keeps its
                ' incoming value.
                MessageBox.Show("Please select a product to compare the reports.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            Call ErrorLog.ActiveErrorLogWriter.WriteToLog(Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                                                      Reflection.MethodBase.GetCurrentMethod.Name, Err.Number, Err.Description)
            ' Only exceptions from the setup or from CompareArchiveData reach this handler,
            ' because formatting errors are handled inside FormatComparedPath.
            Compareddataset = Nothing
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as CompareReports_WithFormatting but without the formatting step; the dataset
    ''' from CompareArchiveData never passes through FormatComparedPath.
    ''' </summary>
    Public Sub CompareReportsGeneric(Optional ByVal Tocomparereport As String = Nothing, _
                                            Optional ByVal Tocomparereferencefile As String = Nothing, _
                                            Optional ByVal TocompareTargetfile As String = Nothing, _
                                            Optional ByVal currentproduct As String = Nothing, _
                                            Optional ByVal ToComparedResource As String = "", _
                                            Optional ByVal Horizontalview As Boolean = True, _
                                            Optional ByVal NeedExtraColumn As Boolean = False, _
                                            Optional ByVal ISCustomized As Boolean = False, _
                                            Optional ByRef Compareddataset As DataSet = Nothing, _
  Optional objComparisonWizard As CompareWizard = Nothing)
        Try
            ''*******************************************************************************
            'True show the progress status update in Marquee
            ''*******************************************************************************
            statusUpdaterObject.MarqueeStyle = True
            storedComparedResult = New List(Of ReportSelectionInfo)
            Dim newSelectionInfo As New ReportSelectionInfo
            If objComparisonWizard Is Nothing Then
                objComparisonWizard = New CompareWizard  '//Comparewizard class is shared normal or comparison wizard.
            End If
            objComparisonWizard.ReportSelectionInfoObject = newSelectionInfo
            Product = currentproduct
            If Product IsNot Nothing Then
                ''*********************************************************************************************************
                '   Set the default report information to be compared and stored to report storage information & 
                '   report selection information 
                ''*********************************************************************************************************

                objreportSelectionInfo.AbsoluteReport = Tocomparereport
                objreportStorageInfo.StoreReport.Add(Tocomparereport)
                objreportStorageInfo.AbsoluteReport = Tocomparereport
                objreportSelectionInfo.AbsoluteReferenceFile = Tocomparereferencefile
                objreportSelectionInfo.CompareResource = ToComparedResource
                objreportSelectionInfo.IsHorizontalView = Horizontalview
                objreportSelectionInfo.IsExtraColumnNeeded = NeedExtraColumn
                objreportSelectionInfo.Productname = currentproduct
                objreportStorageInfo.Productname = currentproduct
                newSelectionInfo.Productname = currentproduct

                ''*********************************************************************************************************
                'Set the Target file
                ''*********************************************************************************************************
                objreportSelectionInfo.AbsoluteTargetFile = TocompareTargetfile


                ''*********************************************************************************************************
                ' Assign values for main module
                ''*********************************************************************************************************
                objComparisonWizard.ReportSelectionInfoObject = objreportSelectionInfo
                objComparisonWizard.objReportStorageInfo = objreportStorageInfo
                objComparisonWizard.Hide()
                objreportSelectionInfo = objComparisonWizard.ReportSelectionInfoObject
                objreportStorageInfo = objComparisonWizard.objReportStorageInfo
                objCompareModule = objComparisonWizard
                ''*********************************************************************************************************
                'verify whether Storage Report count is greater than 0
                ''*********************************************************************************************************
                If objreportStorageInfo.StoreReport.Count > 0 AndAlso _
                 objreportStorageInfo.AbsoluteReport IsNot Nothing Then
                    ' Same archive comparison as CompareReports_WithFormatting; column 0 keeps
                    ' whatever text the comparison put there.
                    CompareArchiveData(objreportStorageInfo, objreportSelectionInfo)
                    ' Assigned only when a comparison ran; when it was skipped the caller
                    ' receives Nothing.
                    Compareddataset = objreportSelectionInfo.ComparedDataset
                Else
                    Compareddataset = Nothing
                End If
            Else
                MessageBox.Show("Please select a product to compare the reports.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            Call ErrorLog.ActiveErrorLogWriter.WriteToLog(Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                                                      Reflection.MethodBase.GetCurrentMethod.Name, Err.Number, Err.Description)
            ' Any exception clears the ByRef dataset, matching the skipped-comparison branch
            ' above.
            Compareddataset = Nothing
        Finally

        End Try
    End Sub




#End Region


#Region "Pathname class"


    ''' <summary>
    ''' Applies StorePathOnly to tables 0, 1 and 2 only; any further tables are left as they are.
    ''' </summary>
    Public Sub FormatComparedPath(ByRef ResultantDataset As DataSet)
        Try
            ' A Nothing dataset is skipped without logging anything.
            If ResultantDataset IsNot Nothing Then
                ' Tables.Item(i) throws for an index that does not exist. For example, a dataset
                ' with two tables has tables 0 and 1 converted, then the failure at index 2 is
                ' logged by the handler below.
                For i As Integer = 0 To 2 '--We need only fileName and path..that's why we hard coded the loop
                    ' Rows are changed in place; the ByRef dataset reference itself is never
                    ' reassigned.
                    StorePathOnly(ResultantDataset.Tables.Item(i))
                Next
            End If
        Catch ex As Exception
            ' Reached only through the table lookup, because StorePathOnly handles its own
            ' exceptions; tables before the failing index keep their converted values.
            Call ErrorLog.ActiveErrorLogWriter.WriteToLog(Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                                                  Reflection.MethodBase.GetCurrentMethod.Name, Err.Number, Err.Description)
        End Try
    End Sub

    'Steps:
    'First Step>>>Get the filename from Data table
    'Second Step>>>Update the value back to data table.
    Public Sub StorePathOnly(ByRef Currenttable As DataTable)
        ' Replaces the value in column 0 of each row with just its file-name part, working in
        ' place on the table passed in.
        Try
            ' A Nothing table returns without logging anything.
            If Not Currenttable Is Nothing Then

                ' An empty table has no rows to visit, so the loop would do nothing either way.
                If Currenttable.Rows.Count >= 1 Then

                    ' Only cell values change during the loop, not the Rows collection itself, so
                    ' writing while enumerating with For Each is allowed.
                    For Each row As DataRow In Currenttable.Rows
                        Dim Fullpath As String = String.Empty
                        ' A DBNull cell gives an empty string from ToString, so it is written back
                        ' as an empty string rather than DBNull.
                        Fullpath = row.Item(0).ToString
                        ' Path.GetFileName keeps the text after the last directory or volume
                        ' separator. C:\Reports\Run1\result.xml becomes result.xml, a path ending
                        ' in a separator becomes an empty string, and a bare result.xml is
                        ' unchanged, so a second pass changes nothing.
                        Dim filename As String = Path.GetFileName(Fullpath)
                        ' An exception here, from GetFileName or from writing a string into the
                        ' column, is caught below and leaves the earlier rows already converted.
                        row.Item(0) = filename
                    Next

                End If

            End If

        Catch ex As Exception
            ' The exception is not rethrown, so FormatComparedPath moves on to the next table
            ' after this one stops part way.
            Call ErrorLog.ActiveErrorLogWriter.WriteToLog(Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                                                  Reflection.MethodBase.GetCurrentMethod.Name, Err.Number, Err.Description)
        Finally
        End Try
    End Sub


#End Region

End Class
