' Compares a reference file against one or more target files for the analyzer form, and builds the
' summary table that reports the comparison counts. DoComparison and DoComparison_CustomCompare
' follow the same steps and differ only in which routine produces the output file: CompareFiles or
' CompareFiles_CustomCompare. Each run resets the Added, Deleted and Modified tables and fills the
' target combo box from the target folders. It then compares either the selected folder's file or,
' for "Compare All", each folder's file in turn, showing the output and making three grid passes
' per file. Both methods work through form fields such as _targetFile, _targetFolders,
' tabFilterCount and _numberOfTargetFileCount, so those fields hold the last file and pass
' processed when a run ends.
Imports System.IO

Imports ARK_Data_Management
Imports ARK_Analyzer_Library
Imports VB = Microsoft.VisualBasic

Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging

Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements TrackFilterClass
    Implements IProcessingDialog

#Region "Variables"

#End Region

#Region "Methods/Functions"

    ''' <summary>
    ''' Runs one comparison. The parameters are Optional, but the body reads reportSelInfo's members
    ''' directly, so callers supply it. AddToolstatus and objectprocessstatusupdater matter only on
    ''' the single-target path. When they are given, progress is reported through them instead of
    ''' through ComparedStatus and processStatusUpdater.
    ''' </summary>
    Friend Sub DoComparison(Optional ByVal reportSelInfo As ReportSelectionInfo = Nothing, Optional ByVal AddToolstatus As ProgressStatus = Nothing, Optional ByVal objectprocessstatusupdater As ProcessStatusUpdater = Nothing)
        Try
            Dim overAllPercentage As Long

            Dim currentProcessIndex As Long = 0

            ' With no outer ProgressStatus, this is a standalone run, and ComparedStatus is reset
            ' to count one step per grid pass. With an outer status, the form's own counters are
            ' seeded only on the first call of a batch, which is the call where its
            ' percentageCompleted is still 0.
            If AddToolstatus Is Nothing Then
                ComparedStatus.ProcessIndex = 0
                ComparedStatus.innerProcessIndex = 1

                currentProcessIndex = overAllPercentage

                If TargetFileListComboBox.SelectedItem <> "Compare All" Then
                    ComparedStatus.processIndexMax = 3
                Else
                    ' Items holds one entry per folder plus the appended "Compare All". Three
                    ' folders give four items, so the maximum becomes 3, one step per folder.
                    ComparedStatus.processIndexMax = TargetFileListComboBox.Items.Count - 1
                End If

            ElseIf AddToolstatus.percentageCompleted = 0 Then
                ProcessIndex = 0
                innerProcessIndex = 1
                processIndexMax = AddToolstatus.processIndexMax
                currentProcessIndex = overAllPercentage
                ProcessIndex = ProcessIndex + innerProcessIndex
            End If

            ' Whichever branch ran above, the form's processIndexMax is set here from the current
            ' combo selection: 3 for a single target (three grid passes), or the folder count for
            ' "Compare All".
            If TargetFileListComboBox.SelectedItem <> "Compare All" Then
                currentProcessIndex = 1
                processIndexMax = 3
            Else
                currentProcessIndex = TargetFileListComboBox.Items.Count
                processIndexMax = TargetFileListComboBox.Items.Count - 1
            End If

            Dim comparisonType As ComparisonTypes
            ' A cancelled dialog skips all the work below, including the key merge and the record
            ' total.
            If isDialogCanceled = False Then
                tabFilterCount = 0


                'Intializing the comparedDataset each time when "Refresh" method is performed
                If objReportSelectionInfo IsNot Nothing Then
                    objReportSelectionInfo.ComparedDataset.Tables.Clear()
                End If

                ' These run right after the clear, so the three tables are recreated in the order
                ' Added, Deleted, Modified on every run.
                If Not objReportSelectionInfo.ComparedDataset.Tables.Contains("Added") Then
                    objReportSelectionInfo.ComparedDataset.Tables.Add("Added")
                End If
                If Not objReportSelectionInfo.ComparedDataset.Tables.Contains("Deleted") Then
                    objReportSelectionInfo.ComparedDataset.Tables.Add("Deleted")
                End If
                If Not objReportSelectionInfo.ComparedDataset.Tables.Contains("Modified") Then
                    objReportSelectionInfo.ComparedDataset.Tables.Add("Modified")
                End If
                ' The combo box is filled only while it is empty, so repeated refreshes do not add
                ' duplicates. "Compare All" is offered only when there are at least two folders,
                ' so a single folder never shows it.
                If reportSelInfo.GetTargetFolder() IsNot Nothing AndAlso TargetFileListComboBox.Items.Count = 0 Then
                    TargetFileListComboBox.Items.Clear()
                    For Each strFolder As String In reportSelInfo.GetTargetFolder()
                        TargetFileListComboBox.Items.Add(strFolder)
                    Next

                    If TargetFileListComboBox.Items.Count >= 2 Then
                        TargetFileListComboBox.Items.Add("Compare All")
                    End If
                End If

                ' When no target has been chosen yet, the run falls back to the target recorded on
                ' reportSelInfo. That value may itself be "Compare All".
                If _targetFile = "" Then
                    _targetFile = reportSelInfo.AbsoluteTargetFile
                End If


                If _targetFile = "Compare All" Then

                    'Progressbar has to be disabled for "Compare All" 02-29-2012
                    _targetFolders = objReportSelectionInfo.GetTargetFolder()
                    ' The flag is set on the shared selection object, so the code that reads it
                    ' later can tell the output came from several targets.
                    objReportSelectionInfo.IsCompareAll = True

                    ' Turning off marquee style gives a determinate bar, which the per-folder
                    ' ProcessIndex steps below advance.
                    processStatusUpdater.MarqueeStyle = False

                    Dim count As Integer
                    ' The loop index is a form field, not a local, so other members see which
                    ' folder is being processed while the loop runs.
                    For _numberOfTargetFileCount = 0 To _targetFolders.Count - 1
                        If processStatusUpdater.IsCancelRequested = False Then

                            ' For this product, target files are found by name search instead of
                            ' by the fixed "<report>.csv" path used for other products.
                            If objReportSelectionInfo.Productname = "ARKSP" Then
                                ' GetFiles lists only the folder's top-level files and returns
                                ' them with the folder path attached. The substring test below
                                ' therefore also sees the directory part of each name.
                                Dim files() As String = Directory.GetFiles(_targetFolders(_numberOfTargetFileCount))


                                _targetFile = Nothing
                                For count = 0 To files.Length - 1
                                    Dim filename As String = files(count)
                                    Dim StrLowerFileName As String = LCase(filename)

                                    ' Only the lowercased copy used for matching has en dashes
                                    ' turned into hyphens. The stored _targetFile keeps the name
                                    ' exactly as listed, so the file can still be opened.
                                    If StrLowerFileName.Contains("–") Then
                                        StrLowerFileName = StrLowerFileName.Replace("–", "-")
                                    End If

                                    ' This is a case-insensitive substring match, and the first
                                    ' hit wins. Directory.GetFiles does not guarantee any order.
                                    ' If no name matches, _targetFile stays Nothing and the folder
                                    ' is not compared.
                                    If StrLowerFileName.Contains(LCase(objReportSelectionInfo.AbsoluteReport)) Then
                                        _targetFile = Nothing
                                        _targetFile = filename
                                        Exit For
                                    End If

                                Next
                            Else
                                ' Other products expect exactly one file per folder, named after
                                ' the report with a .csv extension, for example <folder>\Sales.csv
                                ' for report "Sales".
                                _targetFile = Path.Combine(_targetFolders(_numberOfTargetFileCount), reportSelInfo.AbsoluteReport & ".csv")
                            End If


                            ' Clearing the output first stops a previous folder's result from
                            ' being shown again when this folder has no matching file.
                            reportSelInfo.GetOutputfile = Nothing
                            If _targetFile IsNot Nothing Then
                                reportSelInfo.GetOutputfile = CompareFiles(reportSelInfo.AbsoluteReferenceFile, _targetFile, Nothing, objReportSelectionInfo.Productname)
                            End If

                            If reportSelInfo.Iscanceled = False Then
                                If reportSelInfo.GetOutputfile IsNot Nothing Then
                                    ShowComparedOutput(reportSelInfo.AbsoluteReferenceFile, _targetFile, reportSelInfo.GetOutputfile)

                                    tabFilterCount = 0
                                    ' Runs three passes, with tabFilterCount 0, 1 and 2, matching
                                    ' the three result tables. DoEvents runs before each pass so
                                    ' that a cancel click can be processed between grid loads.
                                    Do
                                        Application.DoEvents()
                                        If processStatusUpdater.IsCancelRequested = False Then
                                            ' Converts the pass number 0, 1 or 2 to the matching
                                            ' ComparisonTypes value for this pass.
                                            comparisonType = tabFilterCount
                                            ShowGridView(reportSelInfo.AbsoluteReferenceFile, _targetFile, _logFileName, reportSelInfo.GetOutputfile)
                                        Else
                                            ' If the cancel is confirmed (_IsProcessedCanceled
                                            ' set), the flag is cleared for the next run. Exit For
                                            ' then leaves the enclosing folder loop, not just this
                                            ' Do loop, so the remaining folders are skipped. If it
                                            ' is not confirmed, the pass is skipped and the loop
                                            ' moves on.
                                            processStatusUpdater.CancelProcess()
                                            If _IsProcessedCanceled = True Then
                                                _IsProcessedCanceled = False
                                                Exit For
                                            End If
                                        End If
                                        tabFilterCount = tabFilterCount + 1
                                    Loop While tabFilterCount <= 2
                                End If
                            Else
                                ' A cancellation reported by the compare step goes through the
                                ' same confirm-and-clear handling as a cancel during the grid
                                ' passes.
                                processStatusUpdater.CancelProcess()
                                If _IsProcessedCanceled = True Then
                                    _IsProcessedCanceled = False
                                    Exit For
                                End If
                            End If
                        Else
                            ' A cancel request seen at the start of a folder ends the loop before
                            ' that folder is touched.
                            Exit For
                        End If

                        ' Progress advances once per folder, including folders skipped because no
                        ' file matched. Four folders therefore always take four steps.
                        ComparedStatus.ProcessIndex += ComparedStatus.innerProcessIndex
                        processStatusUpdater.OnProcessStatusUpdate(objReportSelectionInfo.AbsoluteReport, ComparedStatus.percentageCompleted)
                    Next
                Else
                    reportSelInfo.IsCompareAll = False
                    _targetFolders = objReportSelectionInfo.GetTargetFolder()
                    For _numberOfTargetFileCount = 0 To _targetFolders.Count - 1
                        ' Folder indexes line up with combo indexes because "Compare All" is
                        ' appended after the folders. If SelectedIndex matches no folder (for
                        ' example -1), _targetFile keeps its earlier value.
                        If TargetFileListComboBox.SelectedIndex = _numberOfTargetFileCount Then
                            _targetFile = Path.Combine(_targetFolders(_numberOfTargetFileCount), reportSelInfo.AbsoluteReport & ".csv")
                            objReportSelectionInfo.AbsoluteTargetFile = _targetFile
                        End If
                    Next

                    reportSelInfo.GetOutputfile = CompareFiles(reportSelInfo.AbsoluteReferenceFile, _targetFile, Nothing, reportSelInfo.Productname)
                    If reportSelInfo.GetOutputfile IsNot Nothing Then
                        If reportSelInfo.Iscanceled = False Then
                            ShowComparedOutput(reportSelInfo.AbsoluteReferenceFile, _targetFile, reportSelInfo.GetOutputfile)
                            'Progressbar has to be disabled for "Compare All" 02-29-2012
                            processStatusUpdater.MarqueeStyle = False
                            tabFilterCount = 0

                            Do
                                Application.DoEvents()
                                If processStatusUpdater.IsCancelRequested = False Then
                                    comparisonType = tabFilterCount
                                    ShowGridView(reportSelInfo.AbsoluteReferenceFile, _targetFile, _logFileName, reportSelInfo.GetOutputfile)
                                Else
                                    processStatusUpdater.CancelProcess()
                                    If _IsProcessedCanceled = True Then
                                        _IsProcessedCanceled = False
                                        Exit Do
                                    End If
                                End If

                                ' A standalone run advances ComparedStatus once per pass: three
                                ' passes against a maximum of 3.
                                If AddToolstatus Is Nothing Then
                                    ComparedStatus.ProcessIndex += ComparedStatus.innerProcessIndex
                                    processStatusUpdater.OnProcessStatusUpdate(objReportSelectionInfo.AbsoluteReport, ComparedStatus.percentageCompleted)

                                Else
                                    ' The per-pass share is taken once, on the first pass, as a
                                    ' third of the form's percentageCompleted, so 60 gives 20.
                                    ' Once set, it is never recomputed, so every file in a batch
                                    ' adds the same share.
                                    If tabFilterCount = 0 Then
                                        Dim Averagepersentage As Integer = percentageCompleted / 3
                                        If AddToolstatus.AveragePercentage = 0 Then
                                            AddToolstatus.AveragePercentage = Averagepersentage
                                        End If
                                    End If
                                    ' With a share of 20 and a start of 0, the outer percentage
                                    ' reads 20, 40 and 60 after the three passes.
                                    AddToolstatus.percentageCompleted = AddToolstatus.percentageCompleted + AddToolstatus.AveragePercentage
                                    objectprocessstatusupdater.OnProcessStatusUpdate(objReportSelectionInfo.AbsoluteReport, AddToolstatus.percentageCompleted)
                                End If
                                tabFilterCount = tabFilterCount + 1
                            Loop While tabFilterCount <= 2
                        End If
                    End If
                End If


                ' Note:Consolidating all unique keys into single list

                If _primaryKeysList IsNot Nothing Then
                    ' Merges this run's keys into the shared list without duplicates, so
                    ' refreshing the same comparison leaves one entry per key. Each Contains call
                    ' scans the whole list.
                    For Each strArrayItem As String In _primaryKeysList
                        If Not objReportSelectionInfo.UniqueKeyList.Contains(strArrayItem) Then
                            objReportSelectionInfo.UniqueKeyList.Add(strArrayItem)
                        End If
                    Next
                End If

                ' Publishes the form's target record total on the shared selection object for
                ' later readers.
                objReportSelectionInfo.TotalTargetRecordProcessed = _totalTargetFilesRecordProcessed

            End If

        Catch ex As Exception
            ' Errors are logged, not rethrown, so the caller sees a normal return, possibly after
            ' only some folders have been compared.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as DoComparison, step for step. The only difference is that
    ''' CompareFiles_CustomCompare produces the output file for each target. Changes to either
    ''' method's progress, cancel or folder handling usually need to be made in both.
    ''' </summary>
    Friend Sub DoComparison_CustomCompare(Optional ByVal reportSelInfo As ReportSelectionInfo = Nothing, Optional ByVal AddToolstatus As ProgressStatus = Nothing, Optional ByVal objectprocessstatusupdater As ProcessStatusUpdater = Nothing)
        Try
            Dim overAllPercentage As Long

            Dim currentProcessIndex As Long = 0

            ' Progress is seeded exactly as in DoComparison: ComparedStatus for standalone runs,
            ' and the form's counters on the first call of a batch.
            If AddToolstatus Is Nothing Then
                ComparedStatus.ProcessIndex = 0
                ComparedStatus.innerProcessIndex = 1

                currentProcessIndex = overAllPercentage

                If TargetFileListComboBox.SelectedItem <> "Compare All" Then
                    ComparedStatus.processIndexMax = 3
                Else
                    ComparedStatus.processIndexMax = TargetFileListComboBox.Items.Count - 1
                End If

            ElseIf AddToolstatus.percentageCompleted = 0 Then
                ProcessIndex = 0
                innerProcessIndex = 1
                processIndexMax = AddToolstatus.processIndexMax
                currentProcessIndex = overAllPercentage
                ProcessIndex = ProcessIndex + innerProcessIndex
            End If

            If TargetFileListComboBox.SelectedItem <> "Compare All" Then
                currentProcessIndex = 1
                processIndexMax = 3
            Else
                currentProcessIndex = TargetFileListComboBox.Items.Count
                processIndexMax = TargetFileListComboBox.Items.Count - 1
            End If


            Dim comparisonType As ComparisonTypes
            If isDialogCanceled = False Then
                tabFilterCount = 0


                'Intializing the comparedDataset each time when "Refresh" method is performed
                If objReportSelectionInfo IsNot Nothing Then
                    ' Clearing and recreating the three tables gives each refresh an empty Added,
                    ' Deleted and Modified set before CompareFiles_CustomCompare fills them.
                    objReportSelectionInfo.ComparedDataset.Tables.Clear()
                End If

                If Not objReportSelectionInfo.ComparedDataset.Tables.Contains("Added") Then
                    objReportSelectionInfo.ComparedDataset.Tables.Add("Added")
                End If
                If Not objReportSelectionInfo.ComparedDataset.Tables.Contains("Deleted") Then
                    objReportSelectionInfo.ComparedDataset.Tables.Add("Deleted")
                End If
                If Not objReportSelectionInfo.ComparedDataset.Tables.Contains("Modified") Then
                    objReportSelectionInfo.ComparedDataset.Tables.Add("Modified")
                End If
                If reportSelInfo.GetTargetFolder() IsNot Nothing AndAlso TargetFileListComboBox.Items.Count = 0 Then
                    TargetFileListComboBox.Items.Clear()
                    For Each strFolder As String In reportSelInfo.GetTargetFolder()
                        TargetFileListComboBox.Items.Add(strFolder)
                    Next

                    If TargetFileListComboBox.Items.Count >= 2 Then
                        TargetFileListComboBox.Items.Add("Compare All")
                    End If
                End If

                If _targetFile = "" Then
                    _targetFile = reportSelInfo.AbsoluteTargetFile
                End If

                If _targetFile = "Compare All" Then

                    'Progressbar has to be disabled for "Compare All" 02-29-2012
                    _targetFolders = objReportSelectionInfo.GetTargetFolder()
                    objReportSelectionInfo.IsCompareAll = True
                    processStatusUpdater.MarqueeStyle = False

                    Dim count As Integer
                    For _numberOfTargetFileCount = 0 To _targetFolders.Count - 1
                        If processStatusUpdater.IsCancelRequested = False Then

                            ' Name search applies here too, with the same first-match rule and en
                            ' dash handling as in DoComparison.
                            If objReportSelectionInfo.Productname = "ARKSP" Then
                                Dim files() As String = Directory.GetFiles(_targetFolders(_numberOfTargetFileCount))


                                _targetFile = Nothing
                                For count = 0 To files.Length - 1
                                    Dim filename As String = files(count)
                                    Dim StrLowerFileName As String = LCase(filename)

                                    If StrLowerFileName.Contains("–") Then
                                        StrLowerFileName = StrLowerFileName.Replace("–", "-")
                                    End If

                                    If StrLowerFileName.Contains(LCase(objReportSelectionInfo.AbsoluteReport)) Then

                                        _targetFile = Nothing
                                        _targetFile = filename
                                        Exit For

                                    End If

                                Next
                            Else
                                _targetFile = Path.Combine(_targetFolders(_numberOfTargetFileCount), reportSelInfo.AbsoluteReport & ".csv")
                            End If


                            reportSelInfo.GetOutputfile = Nothing
                            If _targetFile IsNot Nothing Then
                                ' The custom compare routine runs only when a file was found.
                                ' Otherwise the output stays Nothing and the folder shows nothing.
                                reportSelInfo.GetOutputfile = CompareFiles_CustomCompare(reportSelInfo.AbsoluteReferenceFile, _targetFile, Nothing, objReportSelectionInfo.Productname)
                            End If

                            If reportSelInfo.Iscanceled = False Then
                                If reportSelInfo.GetOutputfile IsNot Nothing Then
                                    ShowComparedOutput(reportSelInfo.AbsoluteReferenceFile, _targetFile, reportSelInfo.GetOutputfile)

                                    tabFilterCount = 0
                                    Do
                                        Application.DoEvents()
                                        If processStatusUpdater.IsCancelRequested = False Then
                                            comparisonType = tabFilterCount
                                            ShowGridView(reportSelInfo.AbsoluteReferenceFile, _targetFile, _logFileName, reportSelInfo.GetOutputfile)
                                        Else
                                            processStatusUpdater.CancelProcess()
                                            If _IsProcessedCanceled = True Then
                                                _IsProcessedCanceled = False
                                                ' Exit For here also ends the folder loop, so a
                                                ' confirmed cancel stops all remaining targets.
                                                Exit For
                                            End If
                                        End If
                                        tabFilterCount = tabFilterCount + 1
                                    Loop While tabFilterCount <= 2
                                End If
                            Else
                                processStatusUpdater.CancelProcess()
                                If _IsProcessedCanceled = True Then
                                    _IsProcessedCanceled = False
                                    Exit For
                                End If
                            End If
                        Else
                            Exit For
                        End If

                        ComparedStatus.ProcessIndex += ComparedStatus.innerProcessIndex
                        processStatusUpdater.OnProcessStatusUpdate(objReportSelectionInfo.AbsoluteReport, ComparedStatus.percentageCompleted)
                    Next
                Else
                    reportSelInfo.IsCompareAll = False
                    _targetFolders = objReportSelectionInfo.GetTargetFolder()
                    For _numberOfTargetFileCount = 0 To _targetFolders.Count - 1
                        If TargetFileListComboBox.SelectedIndex = _numberOfTargetFileCount Then
                            _targetFile = Path.Combine(_targetFolders(_numberOfTargetFileCount), reportSelInfo.AbsoluteReport & ".csv")
                            objReportSelectionInfo.AbsoluteTargetFile = _targetFile
                        End If
                    Next

                    ' Called even when no folder index matched the selection, in which case the
                    ' earlier _targetFile is compared.
                    reportSelInfo.GetOutputfile = CompareFiles_CustomCompare(reportSelInfo.AbsoluteReferenceFile, _targetFile, Nothing, reportSelInfo.Productname)

                    If reportSelInfo.GetOutputfile IsNot Nothing Then
                        If reportSelInfo.Iscanceled = False Then
                            ShowComparedOutput(reportSelInfo.AbsoluteReferenceFile, _targetFile, reportSelInfo.GetOutputfile)
                            'Progressbar has to be disabled for "Compare All" 02-29-2012
                            processStatusUpdater.MarqueeStyle = False
                            tabFilterCount = 0

                            Do
                                Application.DoEvents()
                                If processStatusUpdater.IsCancelRequested = False Then
                                    comparisonType = tabFilterCount
                                    ShowGridView(reportSelInfo.AbsoluteReferenceFile, _targetFile, _logFileName, reportSelInfo.GetOutputfile)
                                Else
                                    processStatusUpdater.CancelProcess()
                                    If _IsProcessedCanceled = True Then
                                        _IsProcessedCanceled = False
                                        ' On the single-target path, Exit Do leaves only the pass
                                        ' loop, and the key merge below still runs.
                                        Exit Do
                                    End If
                                End If

                                If AddToolstatus Is Nothing Then
                                    ComparedStatus.ProcessIndex += ComparedStatus.innerProcessIndex
                                    processStatusUpdater.OnProcessStatusUpdate(objReportSelectionInfo.AbsoluteReport, ComparedStatus.percentageCompleted)
                                Else
                                    If tabFilterCount = 0 Then
                                        ' As in DoComparison, the form's percentageCompleted is
                                        ' split into thirds once, and the same share is added on
                                        ' each of the three passes.
                                        Dim Averagepersentage As Integer = percentageCompleted / 3
                                        If AddToolstatus.AveragePercentage = 0 Then
                                            AddToolstatus.AveragePercentage = Averagepersentage
                                        End If
                                    End If
                                    AddToolstatus.percentageCompleted = AddToolstatus.percentageCompleted + AddToolstatus.AveragePercentage
                                    objectprocessstatusupdater.OnProcessStatusUpdate(objReportSelectionInfo.AbsoluteReport, AddToolstatus.percentageCompleted)
                                End If
                                tabFilterCount = tabFilterCount + 1
                            Loop While tabFilterCount <= 2
                        End If
                    End If
                End If


                ' Note:Consolidating all unique keys into single list

                If _primaryKeysList IsNot Nothing Then
                    For Each strArrayItem As String In _primaryKeysList
                        If Not objReportSelectionInfo.UniqueKeyList.Contains(strArrayItem) Then
                            objReportSelectionInfo.UniqueKeyList.Add(strArrayItem)
                        End If
                    Next
                End If


                objReportSelectionInfo.TotalTargetRecordProcessed = _totalTargetFilesRecordProcessed
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the summary table as six label rows with a "Values" column, and fills the rows by
    ''' position from the counts passed in and from the record totals. The label order therefore
    ''' must stay in step with the rowIndex branches below.
    ''' </summary>
    Friend Sub GetSummaryTabValues(ByVal AddedCount As Long, ByVal DeletedCount As Long, ByVal ModifiedCount As Long)
        Try
            ' Clearing both rows and columns lets the columns be added again in a fixed order:
            ' "Summary Report" first, then "Values".
            If objReportSelectionInfo IsNot Nothing AndAlso objReportSelectionInfo.SummaryDataTable IsNot Nothing AndAlso objReportSelectionInfo.SummaryDataTable.Columns.Count > 0 Then
                objReportSelectionInfo.SummaryDataTable.Rows.Clear()
                objReportSelectionInfo.SummaryDataTable.Columns.Clear()
            End If

            Dim totalChanges As Integer = 0
            Dim summaryValues As New List(Of String)

            ' The list is new at this point, so every Contains check is false and all six labels
            ' are added in this order.
            If Not summaryValues.Contains("Number of Added values") Then
                summaryValues.Add("Number of Added values")
            End If
            If Not summaryValues.Contains("Number of Deleted values") Then
                summaryValues.Add("Number of Deleted values")
            End If
            If Not summaryValues.Contains("Number of Modified values") Then
                summaryValues.Add("Number of Modified values")
            End If
            If Not summaryValues.Contains("Total Changes") Then
                summaryValues.Add("Total Changes")
            End If
            If Not summaryValues.Contains("Total number of records processed in reference file") Then
                summaryValues.Add("Total number of records processed in reference file")
            End If
            If Not summaryValues.Contains("Total number of records processed in Compared file") Then
                summaryValues.Add("Total number of records processed in Compared file")
            End If

            If objReportSelectionInfo IsNot Nothing AndAlso objReportSelectionInfo.SummaryDataTable IsNot Nothing Then
                If Not objReportSelectionInfo.SummaryDataTable.Columns.Contains("Summary Report") Then
                    objReportSelectionInfo.SummaryDataTable.Columns.Add("Summary Report")
                End If

                ' Each row is created with only its label. Its value is filled in by the loop
                ' further down.
                If objReportSelectionInfo.SummaryDataTable.Columns.Count >= 1 Then
                    For Each strSummaryData As String In summaryValues
                        objReportSelectionInfo.SummaryDataTable.Rows.Add(strSummaryData)
                    Next
                End If
            End If

            If Not objReportSelectionInfo.SummaryDataTable.Columns.Contains("Values") Then
                objReportSelectionInfo.SummaryDataTable.Columns.Add("Values")
            End If

            ' Division binds tighter than addition, so only the modified count is halved. Added 4,
            ' deleted 2 and modified 6 give 4 + 2 + 3 = 9. That matches the halved modified value
            ' shown in row 2.
            totalChanges = AddedCount + DeletedCount + ModifiedCount / 2

            Dim rowIndex As Integer = 0

            ' Its return value is not used. It is called before the row loop so that anything it
            ' records is in place before rows 4 and 5 read the totals.
            GetTotalLinesOfRecordsProcessed(objReportSelectionInfo.AbsoluteReferenceFile, objReportSelectionInfo.AbsoluteTargetFile)

            For Each drSummaryDataItem As DataRow In objReportSelectionInfo.SummaryDataTable.Rows
                If rowIndex = 0 Then
                    drSummaryDataItem("Values") = AddedCount
                ElseIf rowIndex = 1 Then
                    drSummaryDataItem("Values") = DeletedCount
                ElseIf rowIndex = 2 Then
                    ' The Double result is rounded when stored in the Long, and VB rounds halves
                    ' to even: 6 gives 3, 5 gives 2.
                    ModifiedCount = ModifiedCount / 2
                    ' The lowercase "values" still finds the "Values" column, because DataRow
                    ' column lookup ignores case when only one column matches.
                    drSummaryDataItem("values") = ModifiedCount
                ElseIf rowIndex = 3 Then
                    drSummaryDataItem("values") = totalChanges
                ElseIf rowIndex = 4 Then
                    drSummaryDataItem("values") = objReportSelectionInfo.TotalReferenceRecordProcessed
                ElseIf rowIndex = 5 Then
                    ' For "Compare All", the target count is recomputed as the sum over each
                    ' folder's "<report>.csv", built with a backslash separator. The fixed file
                    ' name is used here, not the name-searched file.
                    If TargetFileListComboBox.SelectedItem = "Compare All" Or objReportSelectionInfo.AbsoluteTargetFile = "Compare All" Then
                        Dim totalTargetFilesRecordProcessed As Long = 0
                        For Each strTargetFolder As String In objReportSelectionInfo.GetTargetFolder()
                            totalTargetFilesRecordProcessed += GetTotalLinesOfRecordsProcessedForCOmpareall(strTargetFolder & "\" & objReportSelectionInfo.AbsoluteReport & ".csv")
                        Next
                        drSummaryDataItem("Values") = totalTargetFilesRecordProcessed
                    Else
                        ' A single target uses the total held in the form field.
                        drSummaryDataItem("Values") = _totalTargetFilesRecordProcessed
                    End If
                End If
                rowIndex += 1
            Next


        Catch ex As Exception
            ' Failures are logged and swallowed, so the summary table may be left partly filled.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Exposes the folder list through TrackFilterClass. The comparison methods overwrite it from
    ''' the selection object on every run.
    ''' </summary>
    Public Property TargetFolders() As List(Of String) Implements TrackFilterClass.TargetFolders
        Get
            Return _targetFolders
        End Get
        Set(ByVal value As List(Of String))
            _targetFolders = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the form's target file list through TrackFilterClass, with no copying or checks.
    ''' </summary>
    Public Property TargetFilesList() As List(Of String) Implements TrackFilterClass.TargetFilesList
        Get
            Return _targetFileList
        End Get
        Set(ByVal value As List(Of String))
            _targetFileList = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the form's output file path through TrackFilterClass.
    ''' </summary>
    Public Property OutputFile() As String Implements TrackFilterClass.OutputFile
        Get
            Return _outputFile
        End Get
        Set(ByVal value As String)
            _outputFile = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this to "Compare All" makes the next comparison run over every folder. Any other
    ''' non-empty value is replaced by the selected folder's path on the single-target path.
    ''' </summary>
    Public Property targetfile() As String Implements TrackFilterClass.targetfile
        Get
            Return _targetFile
        End Get
        Set(ByVal value As String)
            _targetFile = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the form's reference file field through TrackFilterClass.
    ''' </summary>
    Public Property referenceFile() As String Implements TrackFilterClass.referenceFile
        Get
            Return _referenceFile
        End Get
        Set(ByVal value As String)
            _referenceFile = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the form's filteredDataset field through TrackFilterClass under this name. Get and
    ''' set both use that same field.
    ''' </summary>
    Public Property filterdataset() As DataSet Implements TrackFilterClass.filterdataset
        Get
            Return filteredDataset
        End Get
        Set(ByVal value As DataSet)
            filteredDataset = value
        End Set
    End Property
#End Region

End Class
