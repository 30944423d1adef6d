' Drives direct report comparison and export for the analyzer form. CompareReportsdirectly and
' DirectExport merge the given reports, reference folder and target folders, without duplicates,
' into the shared objreportStorageInfo and objreportSelectionInfo fields, set options and start a
' status updater. Within this code, objCompareModule, whose controls DirectExport writes, is
' assigned only by CompareReportsdirectly. CompareReports_DirectExport then compares each stored
' report, appends the result to storedComparedResult and exports it as those controls direct. The
' remaining loops compare stored reports and gather modified records into a table placed in
' CustomCompareDataset, and every method logs exceptions without rethrowing them.
Imports ARK_Data_Management
Imports ARK_Analyzer_Library
Imports ARKParentUI
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI


Partial Public Class ARKAnalyzer
    Implements ARK_Data_Management.TrackFilterClass
    Implements ARK_Data_Management.IProcessingDialog
    Implements ARK_Data_Management.DirectComparison

#Region "Attributes"

    'Export pupose

    ' Compare the direc two reports
    Public Sub CompareReportsdirectly(Optional ByVal Tocomparereports As List(Of String) = Nothing, Optional ByVal Tocomparereferencefolder As String = Nothing, Optional ByVal TocompareTargetfolderlist As List(Of String) = Nothing, Optional ByVal currentproduct As String = Nothing, Optional ByVal ToComparedResource As String = "", Optional ByVal Horizontalview As Boolean = True, Optional ByVal NeedExtraColumn As Boolean = False, Optional ByVal ISCustomized As Boolean = False, Optional ByVal objComparisonWizard As CompareWizard = Nothing)
        ' Fills the shared storage and selection info from the arguments and passes them through
        ' the wizard. It starts the comparison only when a product, at least one report, a
        ' reference folder and at least one target folder are present. The lists are merged into,
        ' not cleared, so entries from earlier calls still count. Any exception is logged by the
        ' Catch and the call returns quietly, including the NullReferenceException that For Each
        ' raises when a list argument is left at its Nothing default.
        Try
            statusUpdaterObject.MarqueeStyle = True
            ' A fresh result list is created on every call, so results from a previous comparison
            ' are dropped; CompareReports_DirectExport appends one entry per compared report to
            ' it.
            storedComparedResult = New List(Of ReportSelectionInfo)
            Dim objNewSelectionInfo As New ReportSelectionInfo
            'show the comparision wizard
            If objComparisonWizard Is Nothing Then
                ' A caller may pass an existing wizard to reuse it; otherwise a new one is
                ' created, and either way it is only configured and hidden here, never shown.
                objComparisonWizard = New CompareWizard()
            End If
            ' The wizard starts with an empty selection; on the product path it is replaced below
            ' by the shared objreportSelectionInfo, so the wizard keeps this empty one only when
            ' no product is given.
            objComparisonWizard.ReportSelectionInfoObject = objNewSelectionInfo

            'need to find the storeReport
            ModFunction.Product = currentproduct
            If Not ModFunction.Product Is Nothing Then
                ' Reports already stored are skipped, so StoreReport holds each name once; passing
                ' A, B, A into an empty list leaves A, B.
                For Each ReportName As String In Tocomparereports
                    If Not objreportStorageInfo.StoreReport.Contains(ReportName) Then
                        objreportStorageInfo.StoreReport.Add(ReportName)
                    End If
                Next

                'Need to find the Reference Folder
                If Not objreportStorageInfo.ReferenceFolder.Contains(Tocomparereferencefolder) Then
                    objreportStorageInfo.ReferenceFolder.Add(Tocomparereferencefolder)
                End If
                ' The reference folder also becomes AbsoluteReport on the storage info, which the
                ' start condition below requires to be set.
                objreportStorageInfo.AbsoluteReport = Tocomparereferencefolder

                ' View and column options travel on the shared selection info, and the product
                ' name is copied to all three info objects so later steps can read it from
                ' whichever one they hold.
                objreportSelectionInfo.CompareResource = ToComparedResource
                objreportSelectionInfo.IsHorizontalView = Horizontalview
                objreportSelectionInfo.IsExtraColumnNeeded = NeedExtraColumn
                objreportSelectionInfo.Productname = currentproduct
                objreportStorageInfo.Productname = currentproduct
                objNewSelectionInfo.Productname = currentproduct

                ' Target folders are merged the same duplicate-free way, so an existing X plus
                ' passed X, Y gives X, Y.
                For Each targetFolder As String In TocompareTargetfolderlist
                    If Not objreportSelectionInfo.GetTargetFolder.Contains(targetFolder) Then
                        objreportSelectionInfo.GetTargetFolder.Add(targetFolder)
                    End If
                Next
                ' The shared objects are handed to the wizard and read back after Hide, so from
                ' here on the fields point at whatever the wizard's properties return;
                ' objCompareModule keeps the wizard so the export methods can read and set its
                ' controls.
                objComparisonWizard.ReportSelectionInfoObject = objreportSelectionInfo
                objComparisonWizard.objReportStorageInfo = objreportStorageInfo

                objComparisonWizard.Hide()
                objreportSelectionInfo = objComparisonWizard.ReportSelectionInfoObject
                objreportStorageInfo = objComparisonWizard.objReportStorageInfo
                objCompareModule = objComparisonWizard

                'actual compare of report
                If objreportStorageInfo.StoreReport.Count > 0 AndAlso objreportStorageInfo.AbsoluteReport IsNot Nothing AndAlso objreportSelectionInfo.GetTargetFolder.Count > 0 Then
                    statusUpdaterObject.StartProcess(mainFormObject, "", Nothing)
                    DirectComparisonResults(objComparisonWizard)
                End If
            Else
                MessageBox.Show("Please select a product to compare the reports.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares an export run: merges reports and target folders into the shared info objects,
    ''' copies the compare resource, resets the progress counters, sets the export controls on
    ''' objCompareModule, then starts ExportStatusUpdater. The product comes from
    ''' ModFunction.GetProduct rather than a parameter. objCompareModule must already hold a wizard,
    ''' as CompareReportsdirectly sets it, because its controls are written directly; a Nothing
    ''' wizard or list argument ends in the Catch.
    ''' </summary>
    Public Sub DirectExport(Optional ByVal Tocomparereports As List(Of String) = Nothing, Optional ByVal Tocomparereferencefolder As String = Nothing, Optional ByVal TocompareTargetfolderlist As List(Of String) = Nothing, Optional ByVal ExportFormat As String = "CSV", Optional ByVal ExportCombined As Boolean = True, Optional ByVal ToComparedResource As String = "", Optional ByVal objComparisonWizard As CompareWizard = Nothing)
        Dim ToComparedFolderList As New List(Of String)
        Dim TotalLicalFolderSelected As Long = 0
        Dim ToCompareAllFolders As Boolean = True
        Dim AllFoldersProgressCounter As Long = 0
        ' The export-all record type is selected in both branches below, so the ExportCombined
        ' flag changes only the each-folder checkbox.
        Dim recordsType As String = _EXPORTALL_TYPE

        Try
            ' To comparef the localfolders

            'Insert each report in to the storeReport

            For Each myLocalFolder As String In Tocomparereports
                If Not objreportStorageInfo.StoreReport.Contains(myLocalFolder) Then
                    objreportStorageInfo.StoreReport.Add(myLocalFolder)
                End If

            Next

            For Each TargetFolder As String In TocompareTargetfolderlist
                If Not objreportSelectionInfo.GetTargetFolder.Contains(TargetFolder) Then
                    objreportSelectionInfo.GetTargetFolder.Add(TargetFolder)
                End If
            Next


            'Set Local compare as ARK IIS is the Product
            objreportStorageInfo.Productname = ModFunction.GetProduct
            ' CompareResource is stored on both objects because CompareReports_DirectExport builds
            ' each per-report selection from the storage info's ComparedResource, not from the
            ' selection it receives.
            objreportSelectionInfo.CompareResource = ToComparedResource
            objreportStorageInfo.ComparedResource = ToComparedResource
            If Not objreportStorageInfo.ReferenceFolder.Contains(Tocomparereferencefolder) Then
                objreportStorageInfo.ReferenceFolder.Add(Tocomparereferencefolder)
            End If

            ' intiate the progress and initiate the compare process
            TotalLicalFolderSelected = objreportStorageInfo.StoreReport.Count
            AddToolStatus.ProcessIndex = 0
            AddToolStatus.innerProcessIndex = 1
            AllFoldersProgressCounter = TotalLicalFolderSelected
            AddToolStatus.processIndexMax = TotalLicalFolderSelected
            'Set ProgressBar When Export Cobined Reports is Selected
            Dim AllFoldersProgressValue As Int64 = 1
            Dim EachFolderProgressValue As Int64 = 1
            ' The checked export radio button is what makes CompareReports_DirectExport export
            ' each compared result and show its final message; with it unchecked, results would
            ' only be stored.
            objCompareModule.ExportRadioButton.Checked = True
            ' Combined export clears the each-folder box, which makes CompareReports_DirectExport
            ' use the literal target "Compare All" and call ExportComparedReports. Separate export
            ' checks it, giving a per-report target file and ExportAllFolders.
            If ExportCombined Then
                'Set the Export All Records if combined export is selected
                objCompareModule.ExportEachFolderCheckBox.Checked = False
                ' The record type and ExportFormat should match items in the combo boxes, since
                ' the export later reads SelectedItem.ToString from them.
                objCompareModule.RecordTypeComboBox.SelectedItem = recordsType
                'Set the Export Format
                objCompareModule.FormatComboBox.SelectedItem = ExportFormat
                'Set the export location
                objCompareModule.ExportPathTextBox.Text = My.Application.Info.DirectoryPath & "\" & "Export"
            Else
                objCompareModule.ExportEachFolderCheckBox.Checked = True
                objCompareModule.RecordTypeComboBox.SelectedItem = recordsType
                'Set the Export Format
                objCompareModule.FormatComboBox.SelectedItem = ExportFormat
                'Set the export location
                objCompareModule.ExportPathTextBox.Text = My.Application.Info.DirectoryPath & "\" & "Export"

            End If
            ' The per-report loop in CompareReports_DirectExport reports progress and checks for
            ' cancellation through this same ExportStatusUpdater.
            ExportStatusUpdater.StartProcess(mainFormObject, "E", Nothing)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Compares every stored report against its reference file and the merged target folders,
    ''' stores each result and exports it according to objCompareModule's controls, then shows a
    ''' success or partial message. The parameters share their names with the class fields apart
    ''' from case, which Visual Basic ignores, so inside this method those names mean the
    ''' parameters. Reassigning objreportSelectionInfo below therefore leaves the shared field
    ''' untouched.
    ''' </summary>
    Private Sub CompareReports_DirectExport(ByVal objreportStorageinfo As ReportStorageInfo, ByVal objreportSelectionInfo As ReportSelectionInfo)
        Dim ToComparedFolderList As New List(Of String)
        Dim TotalLicalFolderSelected As Long = 0
        Dim ToCompareAllFolders As Boolean = True
        Dim AllFoldersProgressCounter As Long = 0
        Try

            ' Progress is reset to index 0 with the stored report count as its maximum, written to
            ' both the class field and AddToolStatus.
            TotalLicalFolderSelected = objreportStorageinfo.StoreReport.Count
            AddToolStatus.ProcessIndex = 0
            AddToolStatus.innerProcessIndex = 1
            processIndexMax = TotalLicalFolderSelected
            AddToolStatus.processIndexMax = TotalLicalFolderSelected
            'Set ProgressBar When Export Cobined Reports is Selected
            Dim AllFoldersProgressValue As Int64 = 1
            Dim EachFolderProgressValue As Int64 = 1

            ' Marquee mode stays on until the first progress update in the loop turns it off.
            Me.ExportStatusUpdater.MarqueeStyle = True
            For Each ReportName As String In objreportStorageinfo.StoreReport
                If Not ExportStatusUpdater.IsCancelRequested Then
                    ' On the first pass the folders come from the selection passed in. On later
                    ' passes objreportSelectionInfo is the previous report's selection, whose
                    ' folders were set from this list, and the Contains check keeps the list free
                    ' of duplicates.
                    For Each targetFolder As String In objreportSelectionInfo.GetTargetFolder
                        If Not ToComparedFolderList.Contains(targetFolder) Then
                            ToComparedFolderList.Add(targetFolder)
                        End If
                    Next
                    ' A new selection per report keeps each entry in storedComparedResult
                    ' separate; product and compare resource come from the storage info.
                    objreportSelectionInfo = New ReportSelectionInfo
                    objreportSelectionInfo.Productname = objreportStorageinfo.Productname
                    objreportSelectionInfo.CompareResource = objreportStorageinfo.ComparedResource
                    objreportSelectionInfo.AbsoluteReport = ReportName
                    objreportSelectionInfo.AbsoluteReferenceFile = DeclareReferenceFile(ReportName, objreportStorageinfo)
                    ' GetTargetFolderList runs first, then SetTargetFolder assigns the accumulated
                    ' list, so the selection ends up with the merged target folders.
                    GetTargetFolderList(objreportSelectionInfo, objreportStorageinfo)
                    objreportSelectionInfo.SetTargetFolder(ToComparedFolderList)
                    'even this point, we are certain that the ToComparedFolderList are not nothing
                    If objCompareModule.ExportRadioButton.Checked And Not objCompareModule.ExportEachFolderCheckBox.Checked Then
                        objreportSelectionInfo.AbsoluteTargetFile = "Compare All"
                    Else
                        objreportSelectionInfo.AbsoluteTargetFile = DeclareTargetFile(ReportName, objreportSelectionInfo)
                    End If
                    objreportSelectionInfo.Iscanceled = False
                    ' The result is stored whether or not it is exported.
                    GetComparisonDetails(objreportSelectionInfo.AbsoluteReferenceFile, objreportSelectionInfo.AbsoluteTargetFile, objreportSelectionInfo)

                    storedComparedResult.Add(objreportSelectionInfo)
                    'Export each folder ?
                    If objCompareModule.ExportRadioButton.Checked Then
                        If objCompareModule.ExportEachFolderCheckBox.Checked Then
                            ExportAllFolders(objCompareModule.RecordTypeComboBox.SelectedItem.ToString, objreportSelectionInfo, ReportName, objCompareModule.ExportPathTextBox.Text, objCompareModule.FormatComboBox.SelectedItem.ToString)
                        Else
                            ExportComparedReports(objCompareModule, objreportSelectionInfo)
                        End If
                    End If

                Else
                    ' On a cancel request the current report is skipped. If _IsProcessedCanceled
                    ' is then True, the loop stops and the run counts as partial; otherwise the
                    ' loop moves on and checks again on the next report.
                    ExportStatusUpdater.CancelProcess()
                    If _IsProcessedCanceled Then
                        ToCompareAllFolders = False
                        Exit For
                    End If
                End If
                'Increase progress for both Combined and Seperate Export
                If objCompareModule.ExportRadioButton.Checked And objCompareModule.ExportEachFolderCheckBox.Checked Then
                    If AllFoldersProgressValue = 1 Then
                        ExportStatusUpdater.MarqueeStyle = False
                    End If
                    ExportStatusUpdater.OnProcessStatusUpdate(ReportName, AddToolStatus.percentageCompleted)
                    AllFoldersProgressValue = AllFoldersProgressValue + 1
                Else
                    If EachFolderProgressValue = 1 Then
                        ExportStatusUpdater.MarqueeStyle = False
                    End If
                    ExportStatusUpdater.OnProcessStatusUpdate(ReportName, AddToolStatus.percentageCompleted)
                    EachFolderProgressValue = EachFolderProgressValue + 1
                End If
            Next
            'Show the Exportsuccess message only when export is initiated
            If objCompareModule.ExportRadioButton.Checked And Not iscontrolfromcancel Then
                If ToCompareAllFolders Then
                    MessageBox.Show("The Reports are exported successfully.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("The partial amount of reports exported successfully.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
    End Sub


    ''' <summary>
    ''' Compares each stored report through GetComparisonDetails, reusing the one selection object
    ''' passed in. Every pass keeps the reference and target files already on it and overwrites only
    ''' the product and report. Modified records from all reports accumulate in the single
    ''' ModifiedMatrixTable, which ends up in CustomCompareDataset with the file path and folder
    ''' name columns removed from its first three tables.
    ''' </summary>
    Private Sub CompareARKIISData_orginal_3_5_2010(ByVal objreportStorageinfo As ReportStorageInfo, ByVal objreportSelectionInfo As ReportSelectionInfo)
        Dim AddCount As Boolean = True
        Dim ModifiedMatrixTable As New DataTable("ModifiedVertical")
        Try

            For Each ReportName As String In objreportStorageinfo.StoreReport
                If Not statusUpdaterObject.IsCancelRequested Then
                    objreportSelectionInfo.Productname = objreportStorageinfo.Productname
                    objreportSelectionInfo.AbsoluteReport = ReportName
                    objreportSelectionInfo.Iscanceled = False
                    'Perform the compare on the given tool and the Report.
                    'This compare "GetComparisonDetails" is for Archived Data.
                    GetComparisonDetails(objreportSelectionInfo.AbsoluteReferenceFile, objreportSelectionInfo.AbsoluteTargetFile, objreportSelectionInfo)

                    ' _targetFile holds the absolute target file here, where CompareCSVFiles
                    ' stores the output file instead.
                    _targetFile = objreportSelectionInfo.AbsoluteTargetFile
                    'Add the storedreport's dataset (for each storedreport) to a customized combined dataset.
                    ' if there is a primary key we compare things using primary keys
                    If HasData(objreportSelectionInfo.GetOutputfile) Then
                        If GetPrimaryKeyList(objreportSelectionInfo.GetOutputfile) Then

                            FilterData(ComparisonTypes.Modified, objreportSelectionInfo.GetOutputfile)

                            ' IsExtraColumnNeeded picks CollectModifiedRecordsExtraColumn over
                            ' CollectModifiedRecords; both write into the same
                            ' ModifiedMatrixTable.
                            If objreportSelectionInfo.IsExtraColumnNeeded Then

                                CollectModifiedRecordsExtraColumn(objreportSelectionInfo, ModifiedMatrixTable)

                            Else
                                CollectModifiedRecords(objreportSelectionInfo, ModifiedMatrixTable)
                            End If
                        End If

                    Else
                        If GetPrimaryKeyList(objreportSelectionInfo.GetOutputfile) Then

                            FilterData(ComparisonTypes.Modified, objreportSelectionInfo.GetOutputfile)

                            If objreportSelectionInfo.IsExtraColumnNeeded Then

                                CollectModifiedRecordsExtraColumn(objreportSelectionInfo, ModifiedMatrixTable)

                            Else

                                CollectModifiedRecords(objreportSelectionInfo, ModifiedMatrixTable)
                            End If
                        End If
                    End If

                    ' Clearing the current dataset first detaches ModifiedMatrixTable from it. A
                    ' DataTable may belong to only one DataSet, so Tables.Add below would
                    ' otherwise reject it on the second report.
                    CustomCompareDataset.Tables.Clear()
                    CustomCompareDataset = objreportSelectionInfo.ComparedDataset
                    CustomCompareDataset.Tables.Add(ModifiedMatrixTable)

                    ' The first three tables must each carry both alias columns; Columns.Remove
                    ' throws on a missing name, which the Catch logs, ending the loop.
                    CustomCompareDataset.Tables.Item(0).Columns.Remove(_FILE_PATH_COLUMN_ALIAS)
                    CustomCompareDataset.Tables.Item(1).Columns.Remove(_FILE_PATH_COLUMN_ALIAS)
                    CustomCompareDataset.Tables.Item(2).Columns.Remove(_FILE_PATH_COLUMN_ALIAS)
                    CustomCompareDataset.Tables.Item(0).Columns.Remove(_FOLDER_NAME_COLUMN_ALIAS)
                    CustomCompareDataset.Tables.Item(1).Columns.Remove(_FOLDER_NAME_COLUMN_ALIAS)
                    CustomCompareDataset.Tables.Item(2).Columns.Remove(_FOLDER_NAME_COLUMN_ALIAS)
                Else
                    ' Exit Sub on a confirmed cancel leaves the remaining reports uncompared;
                    ' otherwise the loop continues and checks the cancel request again.
                    statusUpdaterObject.CancelProcess()
                    If _IsProcessedCanceled Then
                        AddCount = False
                        Exit Sub
                    End If

                End If

            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same loop as the method above but compares through
    ''' GetComparisonDetails_CustomCompare; the reused selection, the shared ModifiedMatrixTable and
    ''' the column removal work the same way.
    ''' </summary>
    Private Sub CompareARKIISData(ByVal objreportStorageinfo As ReportStorageInfo, ByVal objreportSelectionInfo As ReportSelectionInfo)
        Dim AddCount As Boolean = True
        Dim ModifiedMatrixTable As New DataTable("ModifiedVertical")
        Try
            For Each ReportName As String In objreportStorageinfo.StoreReport
                If Not statusUpdaterObject.IsCancelRequested Then
                    objreportSelectionInfo.Productname = objreportStorageinfo.Productname
                    objreportSelectionInfo.AbsoluteReport = ReportName
                    objreportSelectionInfo.Iscanceled = False
                    'Perform the compare on the given tool and the Report.

                    GetComparisonDetails_CustomCompare(objreportSelectionInfo.AbsoluteReferenceFile, objreportSelectionInfo.AbsoluteTargetFile, objreportSelectionInfo)


                    _targetFile = objreportSelectionInfo.AbsoluteTargetFile

                    ' As above, the HasData branches are identical, and a primary key list is what
                    ' gates collection.
                    If HasData(objreportSelectionInfo.GetOutputfile) Then
                        If GetPrimaryKeyList(objreportSelectionInfo.GetOutputfile) Then

                            FilterData(ComparisonTypes.Modified, objreportSelectionInfo.GetOutputfile)

                            If objreportSelectionInfo.IsExtraColumnNeeded Then

                                CollectModifiedRecordsExtraColumn(objreportSelectionInfo, ModifiedMatrixTable)

                            Else
                                CollectModifiedRecords(objreportSelectionInfo, ModifiedMatrixTable)
                            End If
                        End If

                    Else
                        If GetPrimaryKeyList(objreportSelectionInfo.GetOutputfile) Then

                            FilterData(ComparisonTypes.Modified, objreportSelectionInfo.GetOutputfile)

                            If objreportSelectionInfo.IsExtraColumnNeeded Then

                                CollectModifiedRecordsExtraColumn(objreportSelectionInfo, ModifiedMatrixTable)

                            Else

                                CollectModifiedRecords(objreportSelectionInfo, ModifiedMatrixTable)
                            End If
                        End If
                    End If

                    ' Each pass replaces CustomCompareDataset with this report's ComparedDataset,
                    ' so after the loop it holds the last report's tables plus the table gathered
                    ' from all of them.
                    CustomCompareDataset.Tables.Clear()
                    CustomCompareDataset = objreportSelectionInfo.ComparedDataset
                    CustomCompareDataset.Tables.Add(ModifiedMatrixTable)

                    CustomCompareDataset.Tables.Item(0).Columns.Remove(_FILE_PATH_COLUMN_ALIAS)
                    CustomCompareDataset.Tables.Item(1).Columns.Remove(_FILE_PATH_COLUMN_ALIAS)
                    CustomCompareDataset.Tables.Item(2).Columns.Remove(_FILE_PATH_COLUMN_ALIAS)
                    CustomCompareDataset.Tables.Item(0).Columns.Remove(_FOLDER_NAME_COLUMN_ALIAS)
                    CustomCompareDataset.Tables.Item(1).Columns.Remove(_FOLDER_NAME_COLUMN_ALIAS)
                    CustomCompareDataset.Tables.Item(2).Columns.Remove(_FOLDER_NAME_COLUMN_ALIAS)
                Else
                    ' A confirmed cancel returns at once; records collected from earlier reports
                    ' stay in ModifiedMatrixTable.
                    statusUpdaterObject.CancelProcess()
                    If _IsProcessedCanceled Then
                        AddCount = False
                        Exit Sub
                    End If

                End If

            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Same loop as CompareARKIISData with GetComparisonDetails, except that the file path and
    ''' folder name columns are left in place, so CustomCompareDataset here needs no minimum table
    ''' count.
    ''' </summary>
    Private Sub CompareArchiveData(ByVal objreportStorageinfo As ReportStorageInfo, ByVal objreportSelectionInfo As ReportSelectionInfo)
        Dim AddCount As Boolean = True
        Dim ModifiedMatrixTable As New DataTable("ModifiedVertical")
        Try
            For Each ReportName As String In objreportStorageinfo.StoreReport
                If Not statusUpdaterObject.IsCancelRequested Then
                    objreportSelectionInfo.Productname = objreportStorageinfo.Productname
                    objreportSelectionInfo.AbsoluteReport = ReportName
                    objreportSelectionInfo.Iscanceled = False
                    'Perform the compare on the given tool and the Report.
                    'This compare "GetComparisonDetails" is for Archived Data.
                    GetComparisonDetails(objreportSelectionInfo.AbsoluteReferenceFile, objreportSelectionInfo.AbsoluteTargetFile, objreportSelectionInfo)

                    _targetFile = objreportSelectionInfo.AbsoluteTargetFile


                    If HasData(objreportSelectionInfo.GetOutputfile) Then
                        If GetPrimaryKeyList(objreportSelectionInfo.GetOutputfile) Then

                            FilterData(ComparisonTypes.Modified, objreportSelectionInfo.GetOutputfile)

                            If objreportSelectionInfo.IsExtraColumnNeeded Then

                                CollectModifiedRecordsExtraColumn(objreportSelectionInfo, ModifiedMatrixTable)

                            Else
                                CollectModifiedRecords(objreportSelectionInfo, ModifiedMatrixTable)
                            End If
                        End If

                    Else
                        If GetPrimaryKeyList(objreportSelectionInfo.GetOutputfile) Then

                            FilterData(ComparisonTypes.Modified, objreportSelectionInfo.GetOutputfile)

                            If objreportSelectionInfo.IsExtraColumnNeeded Then

                                CollectModifiedRecordsExtraColumn(objreportSelectionInfo, ModifiedMatrixTable)

                            Else

                                CollectModifiedRecords(objreportSelectionInfo, ModifiedMatrixTable)
                            End If
                        End If
                    End If
                    ' Clearing detaches ModifiedMatrixTable from the previous dataset before it is
                    ' added to this report's ComparedDataset.
                    CustomCompareDataset.Tables.Clear()

                    CustomCompareDataset = objreportSelectionInfo.ComparedDataset

                    CustomCompareDataset.Tables.Add(ModifiedMatrixTable)


                Else
                    ' Cancel handling matches the other loops: return on a confirmed cancel,
                    ' otherwise try the next report.
                    statusUpdaterObject.CancelProcess()
                    If _IsProcessedCanceled Then
                        AddCount = False
                        Exit Sub
                    End If

                End If

            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
    End Sub

    ' To compare the CSV files
    Private Sub CompareCSVFiles(ByVal objreportStorageinfo As ReportStorageInfo, ByVal objreportSelectionInfo As ReportSelectionInfo)
        ' Compares each stored report with a fresh selection built from the one passed in, which
        ' serves as a template, and stores each finished selection in storedComparedResult after
        ' clearing that list. Unlike the other loops, CustomCompareDataset keeps its identity and
        ' receives only ModifiedMatrixTable, and _targetFile is set to the output file.
        Dim ToComparedFolderList As New List(Of String)
        Dim TotalCSVFilesSelected As Long = 0
        Dim AllCSVFilesProgressValue As Int64 = 1
        Dim EachCSVFilesProgressValue As Int64 = 1
        Dim ModifiedMatrixTable As New DataTable
        Dim AddCount As Boolean = True
        ' The caller's selection is kept as a template; objreportSelectionInfo is reassigned per
        ' report, so the template itself is not modified here.
        Dim objTemplateInfo As ReportSelectionInfo = objreportSelectionInfo

        Try
            ' This local shadows the class field processIndexMax, so the field set by
            ' CompareReports_DirectExport is not changed here.
            Dim processIndexMax As Long = 0

            'Compare all the reports one by one
            TotalCSVFilesSelected = objreportStorageinfo.StoreReport.Count
            processIndexMax = TotalCSVFilesSelected


            AllCSVFilesProgressValue = 1
            EachCSVFilesProgressValue = 1
            ' Results from any earlier run are dropped, so the list ends with one entry per report
            ' compared here.
            storedComparedResult.Clear()

            For Each ReportName As String In objreportStorageinfo.StoreReport
                If Not statusUpdaterObject.IsCancelRequested Then
                    objreportSelectionInfo = New ReportSelectionInfo
                    objreportSelectionInfo.CompareResource = objTemplateInfo.CompareResource
                    objreportSelectionInfo.IsHorizontalView = objTemplateInfo.IsHorizontalView
                    objreportSelectionInfo.IsExtraColumnNeeded = objTemplateInfo.IsExtraColumnNeeded
                    objreportSelectionInfo.AbsoluteReferenceFile = objTemplateInfo.AbsoluteReferenceFile
                    objreportSelectionInfo.AbsoluteTargetFile = objTemplateInfo.AbsoluteTargetFile
                    ' The target folders are copied into a new list, so changes made through one
                    ' report's selection do not reach the template or the other reports.
                    objreportSelectionInfo.SetTargetFolder(New List(Of String)(objTemplateInfo.GetTargetFolder))
                    objreportSelectionInfo.Productname = objreportStorageinfo.Productname
                    objreportSelectionInfo.AbsoluteReport = ReportName
                    objreportSelectionInfo.Iscanceled = False
                    GetComparisonDetails(objreportSelectionInfo.AbsoluteReferenceFile, objreportSelectionInfo.AbsoluteTargetFile, objreportSelectionInfo)

                    _targetFile = objreportSelectionInfo.GetOutputfile


                    ' Here too both HasData branches run the same primary-key-gated collection
                    ' into ModifiedMatrixTable, which accumulates over all reports.
                    If HasData(objreportSelectionInfo.GetOutputfile) Then
                        If GetPrimaryKeyList(objreportSelectionInfo.GetOutputfile) Then

                            FilterData(ComparisonTypes.Modified, objreportSelectionInfo.GetOutputfile)

                            If objreportSelectionInfo.IsExtraColumnNeeded Then

                                CollectModifiedRecordsExtraColumn(objreportSelectionInfo, ModifiedMatrixTable)

                            Else
                                CollectModifiedRecords(objreportSelectionInfo, ModifiedMatrixTable)
                            End If
                        End If

                    Else
                        If GetPrimaryKeyList(objreportSelectionInfo.GetOutputfile) Then

                            FilterData(ComparisonTypes.Modified, objreportSelectionInfo.GetOutputfile)

                            If objreportSelectionInfo.IsExtraColumnNeeded Then

                                CollectModifiedRecordsExtraColumn(objreportSelectionInfo, ModifiedMatrixTable)

                            Else

                                CollectModifiedRecords(objreportSelectionInfo, ModifiedMatrixTable)
                            End If
                        End If
                    End If

                    ' The same dataset is reused on every pass, so Clear must come before Add;
                    ' adding a table the DataSet already holds would throw.
                    CustomCompareDataset.Tables.Clear()
                    CustomCompareDataset.Tables.Add(ModifiedMatrixTable)
                    ' A cancel request that arrives during this report's comparison keeps its
                    ' result out of storedComparedResult.
                    If Not statusUpdaterObject.IsCancelRequested Then

                        storedComparedResult.Add(objreportSelectionInfo)

                    End If


                Else
                    ' A confirmed cancel returns at once, keeping the results stored so far.
                    statusUpdaterObject.CancelProcess()
                    If _IsProcessedCanceled Then
                        AddCount = False
                        Exit Sub
                    End If

                End If

            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try

    End Sub

#End Region

#Region "Compare class properties"

#End Region
End Class
