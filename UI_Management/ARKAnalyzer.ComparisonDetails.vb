' Locates matching report CSV files in the reference and target folders and counts their data
' records before running a comparison in a new AnalyzerWindowfrm. It also exports comparison
' results, one report per target folder. The lookup functions normalise file names (lowercase, en
' dash to hyphen, ".csv" removed, and for ARKSP anything from "[" on removed) so they can be
' matched against a report name. GetComparisonDetails and its custom variant store the counts on
' the ReportSelectionInfo before the form is built, so the comparison sees them. Both then clear
' the shared primary-key and field-name lists, even when an error was logged.
Imports System.IO
Imports ARK_Data_Management
Imports Pelvera.Office.Application.Logging
Imports ARK_Analyzer_Library
Imports Pelvera.Office.Application.UI
Imports Pelvera.ReportViewer.Manager

Partial Public Class ARKAnalyzer
    Implements TrackFilterClass
    Implements IProcessingDialog
    Implements DirectComparison

    ''' <summary>
    ''' Returns the full path of the reference file whose normalised name equals reportName,
    ''' ignoring case, or an empty string when none matches or an error is logged.
    ''' </summary>
    Private Function DeclareReferenceFile(ByVal reportName As String, Optional ByVal objreportStorageInfo As ReportStorageInfo = Nothing) As String
        Dim strFileName As String = String.Empty
        Dim strpath As String = String.Empty

        Try
            ' Exit For below leaves only the inner file loop, so later reference folders are still
            ' scanned, and a match found in a later folder replaces an earlier one.
            For Each itm_folder As String In objreportStorageInfo.ReferenceFolder
                Dim inputfiles As String()
                inputfiles = System.IO.Directory.GetFiles(itm_folder)
                For Each InputFile In inputfiles
                    Dim strfile As String = Path.GetFileName(InputFile).ToLower()
                    Dim splitstring() As String
                    ' An en dash in a file name is treated as a plain hyphen, so
                    ' "sales–summary.csv" matches the report name "sales-summary".
                    If Not strfile Is Nothing AndAlso strfile.Contains("–") Then
                        strfile = strfile.Replace("–", "-")
                    End If
                    ' The name is already lowercase, so this catches ".CSV" as well, and Replace
                    ' drops every occurrence of ".csv", not only the extension.
                    If strfile.Contains(".csv") Then
                        strfile = strfile.Replace(".csv", "")
                        If Product = "ARKSP" Then
                            ' For ARKSP a bracketed suffix is ignored: "users-list[2]" splits at
                            ' "[" and only "users-list" is compared.
                            splitstring = strfile.Split("[")
                            strfile = splitstring(0)
                        End If
                    End If
                    If LCase(reportName) = LCase(strfile) Then
                        strFileName = InputFile
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception
            ' Errors are logged, not rethrown, so the caller gets whatever strFileName held when
            ' the error occurred.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                                                System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
        Return strFileName
    End Function

    ''' <summary>
    ''' Returns True once any file in any target folder, with a lowercased CSV name stripped of its
    ''' extension, equals a lowercased entry of objReportStorageInfo.StoreReport. Otherwise it
    ''' returns False.
    ''' </summary>
    Private Function GetTargetFolderList(ByVal absolutepath As ReportSelectionInfo,
        Optional ByVal objReportStorageInfo As ReportStorageInfo = Nothing) As Boolean
        Dim ifile As Long
        Dim count As Boolean
        Try
            ifile = 0
            ' count is never reset inside the loops, so one match anywhere keeps the result True.
            For Each itm_folder As String In absolutepath.GetTargetFolder
                Dim inputfiles As String()
                inputfiles = Directory.GetFiles(itm_folder)
                For Each InputFile In inputfiles
                    ' Only CSV files are reduced to a bare lowercase name. Other files keep their
                    ' full path, and Path.GetFileName below then yields their name with its
                    ' extension, in its original case.
                    If Path.GetExtension(InputFile).ToLower() = ".csv" Then
                        InputFile = Path.GetFileName(InputFile).ToLower()
                        ' After the extension check above, the name is known to end in ".csv", so
                        ' it is stripped here, for example "orders.csv" becomes "orders".
                        If LCase(InputFile.EndsWith(".csv")) Then InputFile = InputFile.Replace(".csv", "")
                    End If
                    For Each tmpFile As String In objReportStorageInfo.StoreReport
                        If Path.GetFileName(InputFile) = tmpFile.ToLower() Then count = True
                    Next
                Next
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                                                System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
        Return count
    End Function

    ''' <summary>
    ''' Like DeclareReferenceFile, but it searches only the first target folder and returns Nothing,
    ''' not an empty string, when files exist and none match.
    ''' </summary>
    Private Function DeclareTargetFile(ByVal ReportName As String, ByVal objreportSelectioninfo As ReportSelectionInfo) As String
        Dim strFileName As String = String.Empty
        Dim strpath As String = String.Empty
        Try
            ' Only index 0 of the target folder list is used; other target folders are handled by
            ' ExportAllFolders.
            strFileName = objreportSelectioninfo.GetTargetFolder(0).ToString()
            Dim inputFiles As String()
            inputFiles = System.IO.Directory.GetFiles(strFileName)
            For Each itmFile In inputFiles
                Dim strfile As String = Path.GetFileName(itmFile).ToLower()
                Dim splitstring() As String
                If Not strfile Is Nothing AndAlso strfile.Contains("–") Then
                    strfile = strfile.Replace("–", "-")
                End If
                If strfile.Contains(".csv") Then
                    strfile = strfile.Replace(".csv", "")
                    ' Same ARKSP rule as for reference files: the name is cut at the first "["
                    ' before comparing.
                    If Product = "ARKSP" Then
                        splitstring = strfile.Split("[")
                        strfile = Nothing
                        strfile = splitstring(0)
                    End If
                End If
                ' A match stops the loop with the full path. Each miss resets strpath, so a folder
                ' with no matching file ends with Nothing, and an empty folder keeps String.Empty.
                If LCase(ReportName) = LCase(strfile) Then
                    strpath = itmFile
                    Exit For
                Else
                    strpath = Nothing
                End If
            Next
        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                                                System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        End Try
        Return strpath
    End Function

    ''' <summary>
    ''' Counts non-blank data records in the reference and target files, stores the totals on
    ''' objreportselectioninfo, and then runs DoComparison with the tool status callbacks. Nothing
    ''' is counted or compared when referenceFile is Nothing.
    ''' </summary>
    Friend Function GetComparisonDetails(Optional ByVal referenceFile As String = Nothing, _
                             Optional ByVal targetFile As String = Nothing, _
                             Optional ByVal objreportselectioninfo As ReportSelectionInfo = Nothing) As Boolean
        Dim strItmperRecord As String = String.Empty
        Dim ifile As Long = Nothing
        Dim comp As AnalyzerWindowfrm
        Try
            ' The number of leading lines to skip comes from the reference file's bare name and is
            ' applied to both files.
            ifile = ModFunction.Get_To_Remove_Lines(Path.GetFileNameWithoutExtension(referenceFile))

            If Not referenceFile Is Nothing Then
                ' The target total is reset only when a reference file is given. The reference
                ' total is reset only when that file exists on disk.
                _totalTargetFilesRecordProcessed = 0
                If File.Exists(referenceFile) Then
                    _totalReferenceFileRecordProcessed = 0
                    Dim objFile As StreamReader
                    Dim i As Integer
                    ' Opening and closing once makes a missing permission or a locked file raise
                    ' an error here, before the reader is created, so control goes to the Catch.
                    File.OpenRead(referenceFile).Close()
                    Dim strRecord As String = Nothing
                    i = 0
                    Dim j As Integer
                    objFile = File.OpenText(referenceFile)
                    Do
                        strRecord = objFile.ReadLine
                        If Product = "ARKWE" Or Product = "ARKAD" Then
                            If Not strRecord Is Nothing AndAlso strRecord <> "" Then
                                If i > ifile Then
                                    _totalReferenceFileRecordProcessed += 1
                                End If
                            End If

                        ElseIf Product = "ARKSP" Then
                            ' ARKSP files use blank lines as section breaks, and j tracks how far
                            ' reading has progressed. Checking 3 before 2 means a value of 2 only
                            ' reaches 3 on this pass, and it moves on to 4 on the next line.
                            If j = 3 Then j += 1
                            If j = 2 Then j += 1
                            ' In VB a Nothing string equals "", so end of file also bumps j. Blank
                            ' lines bring j to 1 and then to 2.
                            If strRecord = "" Then j += 1
                            ' Trace: after the second blank line, the next line lifts j to 3 and
                            ' is not counted. From the following line j is above 3, and every
                            ' non-blank line is counted.
                            If j > 3 AndAlso Not strRecord Is Nothing AndAlso strRecord <> "" Then
                                _totalReferenceFileRecordProcessed += 1
                            End If
                        Else
                            If Not strRecord Is Nothing AndAlso strRecord <> "" Then
                                If i > ifile Then
                                    _totalReferenceFileRecordProcessed += 1
                                End If
                            End If
                        End If
                        ' i counts every line read, blank ones included, so ifile skips physical
                        ' lines, not records.
                        i += 1
                    Loop While Not strRecord Is Nothing
                    objFile.Close()
                End If

                ' The target file is counted with the same rules, including ifile taken from the
                ' reference file name, so the two totals are comparable.
                If File.Exists(targetFile) Then
                    Dim objFile1 As StreamReader
                    Dim i As Integer
                    File.OpenRead(targetFile).Close()
                    Dim strRecord As String = Nothing
                    i = 0
                    Dim j As Integer
                    objFile1 = File.OpenText(targetFile)
                    Do
                        strRecord = objFile1.ReadLine
                        If Product = "ARKWE" Or Product = "ARKAD" Then
                            If Not strRecord Is Nothing AndAlso strRecord <> "" Then
                                If i > ifile Then
                                    _totalTargetFilesRecordProcessed += 1
                                End If
                            End If

                        ElseIf Product = "ARKSP" Then
                            If j = 3 Then j += 1
                            If j = 2 Then j += 1
                            If strRecord = "" Then j += 1
                            If j > 3 AndAlso Not strRecord Is Nothing AndAlso strRecord <> "" Then
                                _totalTargetFilesRecordProcessed += 1
                            End If
                        Else
                            If Not strRecord Is Nothing AndAlso strRecord <> "" Then
                                If i > ifile Then
                                    _totalTargetFilesRecordProcessed += 1
                                End If
                            End If
                        End If
                        i += 1
                    Loop While Not strRecord Is Nothing
                    objFile1.Close()
                End If
                comp = New AnalyzerWindowfrm
                ' The totals must be on the selection info before the form is built from it and
                ' DoComparison runs.
                objreportselectioninfo.TotalReferenceRecordProcessed = _totalReferenceFileRecordProcessed
                objreportselectioninfo.TotalTargetRecordProcessed = _totalTargetFilesRecordProcessed
                comp = New AnalyzerWindowfrm(objreportselectioninfo)
                ' AddToolStatus and statusUpdaterObject let the comparison report progress through
                ' this class's status handling.
                comp.DoComparison(objreportselectioninfo, AddToolStatus, statusUpdaterObject)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                                                System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)

        Finally
            ' The shared key and field-name lists are cleared in Finally, so each comparison
            ' starts without data left over from the previous one, whether or not it failed.
            _primaryKeysList = Nothing
            _listOfReferenceFileFieldName = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same counting and bookkeeping as GetComparisonDetails, but the form runs
    ''' DoComparison_CustomCompare instead of DoComparison.
    ''' </summary>
    Friend Function GetComparisonDetails_CustomCompare(Optional ByVal referenceFile As String = Nothing, _
                             Optional ByVal targetFile As String = Nothing, _
                             Optional ByVal objreportselectioninfo As ReportSelectionInfo = Nothing) As Boolean
        Dim strItmperRecord As String = String.Empty
        Dim ifile As Long = Nothing
        Dim comp As AnalyzerWindowfrm
        Try
            ' The skip count again comes from the reference file's bare name and is applied to
            ' both files below.
            ifile = ModFunction.Get_To_Remove_Lines(Path.GetFileNameWithoutExtension(referenceFile))

            If Not referenceFile Is Nothing Then
                _totalTargetFilesRecordProcessed = 0
                If File.Exists(referenceFile) Then
                    _totalReferenceFileRecordProcessed = 0
                    Dim objFile As StreamReader
                    Dim i As Integer
                    File.OpenRead(referenceFile).Close()
                    Dim strRecord As String = Nothing
                    i = 0
                    Dim j As Integer
                    objFile = File.OpenText(referenceFile)
                    Do
                        strRecord = objFile.ReadLine
                        If Product = "ARKWE" Or Product = "ARKAD" Then
                            If Not strRecord Is Nothing AndAlso strRecord <> "" Then
                                If i > ifile Then
                                    _totalReferenceFileRecordProcessed += 1
                                End If
                            End If

                        ElseIf Product = "ARKSP" Then
                            If j = 3 Then j += 1
                            ' Same ARKSP section tracking: after the second blank line, one more
                            ' line is passed over and the non-blank lines after it are counted.
                            If j = 2 Then j += 1
                            If strRecord = "" Then j += 1
                            If j > 3 AndAlso Not strRecord Is Nothing AndAlso strRecord <> "" Then
                                _totalReferenceFileRecordProcessed += 1
                            End If
                        Else
                            If Not strRecord Is Nothing AndAlso strRecord <> "" Then
                                If i > ifile Then
                                    _totalReferenceFileRecordProcessed += 1
                                End If
                            End If
                        End If
                        i += 1
                    Loop While Not strRecord Is Nothing
                    objFile.Close()
                End If

                If File.Exists(targetFile) Then
                    Dim objFile1 As StreamReader
                    Dim i As Integer
                    File.OpenRead(targetFile).Close()
                    Dim strRecord As String = Nothing
                    i = 0
                    Dim j As Integer
                    objFile1 = File.OpenText(targetFile)
                    Do
                        strRecord = objFile1.ReadLine
                        If Product = "ARKWE" Or Product = "ARKAD" Then
                            If Not strRecord Is Nothing AndAlso strRecord <> "" Then
                                If i > ifile Then
                                    _totalTargetFilesRecordProcessed += 1
                                End If
                            End If

                        ElseIf Product = "ARKSP" Then
                            If j = 3 Then j += 1
                            If j = 2 Then j += 1
                            If strRecord = "" Then j += 1
                            ' Target lines follow the reference rules, so both totals measure the
                            ' same section of their files.
                            If j > 3 AndAlso Not strRecord Is Nothing AndAlso strRecord <> "" Then
                                _totalTargetFilesRecordProcessed += 1
                            End If
                        Else
                            If Not strRecord Is Nothing AndAlso strRecord <> "" Then
                                If i > ifile Then
                                    _totalTargetFilesRecordProcessed += 1
                                End If
                            End If
                        End If
                        i += 1
                    Loop While Not strRecord Is Nothing
                    objFile1.Close()
                End If
                comp = New AnalyzerWindowfrm
                objreportselectioninfo.TotalReferenceRecordProcessed = _totalReferenceFileRecordProcessed
                objreportselectioninfo.TotalTargetRecordProcessed = _totalTargetFilesRecordProcessed
                comp = New AnalyzerWindowfrm(objreportselectioninfo)
                ' The totals set above reach the custom comparison through objreportselectioninfo.
                comp.DoComparison_CustomCompare(objreportselectioninfo, AddToolStatus, statusUpdaterObject)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName,
                                                System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)

        Finally
            ' As in GetComparisonDetails, the shared lists are cleared whatever the outcome.
            _primaryKeysList = Nothing
            _listOfReferenceFileFieldName = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes one exported report per target folder for strReportName. Each target folder except
    ''' the first is compared against the first reference folder. Each report holds either one
    ''' record type or all changes, in strFormat.
    ''' </summary>
    Private Sub ExportAllFolders(ByVal strRecordType As String, ByVal objreportSelectionInfo As ReportSelectionInfo,
     ByVal strReportName As String, ByVal strExportPath As String, ByVal strFormat As String)

        Dim oManagerco As Main = Nothing
        Dim folderlistReferenceMultiple As New List(Of String)
        Try

            ' Display labels map to the internal table names used for ComparedDataset. An
            ' unrecognised value is kept as it is and used directly as a table name further down.
            If strRecordType = "Added Records" Then
                strRecordType = _ADDED_TYPE
            ElseIf strRecordType = "Deleted Records" Then
                strRecordType = _DELETED_TYPE
            ElseIf strRecordType = "Modified Records" Then
                strRecordType = _MODIFIED_TYPE
            ElseIf strRecordType = _EXPORTALL_TYPE Then
                strRecordType = _EXPORTALL_TYPE
            End If

            folderlistReferenceMultiple = objreportSelectionInfo.GetTargetFolder

            For Each tmpItm As String In folderlistReferenceMultiple
                ' The first target folder is compared elsewhere, so it is skipped here, ignoring
                ' case. Its report is still exported, using the ComparedDataset it already holds.
                If Not tmpItm.ToLower = objreportSelectionInfo.GetTargetFolder(0).ToLower Then
                    objreportSelectionInfo.Productname = objreportStorageInfo.Productname
                    objreportSelectionInfo.AbsoluteReport = strReportName
                    ' Paths are built as folder plus report name plus ".csv", for example
                    ' "C:\Ref\orders.csv" and "C:\Run2\orders.csv". This assumes the file is named
                    ' exactly after the report.
                    objreportSelectionInfo.AbsoluteReferenceFile = (Path.Combine(objreportStorageInfo.ReferenceFolder(0).ToString(), strReportName)) & ".csv"
                    objreportSelectionInfo.AbsoluteTargetFile = (Path.Combine(tmpItm, strReportName)) & ".csv"
                    ' The cancel flag is cleared before each run, so a cancel from an earlier
                    ' comparison does not stop this one.
                    objreportSelectionInfo.Iscanceled = False
                    Dim comp As AnalyzerWindowfrm = New AnalyzerWindowfrm(objreportSelectionInfo)
                    ' This call passes no status callbacks, unlike the calls in
                    ' GetComparisonDetails.
                    comp.DoComparison(objreportSelectionInfo)
                End If
                ' A new report manager is created for each folder, so headers and data from one
                ' export do not carry into the next.
                oManagerco = New Main("ARK Analyzer Tool", "1.0", "ARK Analyzer Tool", My.Application.Info.DirectoryPath, " _logFileName", False, "", 110, False, False, True, False)
                ' After the comparison, the file fields are reused as header labels in the form
                ' "name(parent)". For example "C:\Data\Run2" becomes "Run2(C:\Data)".
                objreportSelectionInfo.AbsoluteReferenceFile = Path.GetFileName(objreportStorageInfo.ReferenceFolder(0)) & "(" & Path.GetDirectoryName(objreportStorageInfo.ReferenceFolder(0)) & ")"
                objreportSelectionInfo.AbsoluteTargetFile = Path.GetFileName(tmpItm) & "(" & Path.GetDirectoryName(tmpItm) & ")"

                If Not oManagerco Is Nothing Then
                    oManagerco.AddReportHeader("Report Name", objreportSelectionInfo.AbsoluteReport)
                    If Not objreportSelectionInfo.CompareResource Is Nothing Then
                        ' When CompareResource is set, it is included in the header captions; the
                        ' target caption adds "(s)".
                        oManagerco.AddReportHeader("Reference" & Space(1) & objreportSelectionInfo.CompareResource, objreportSelectionInfo.AbsoluteReferenceFile)
                        oManagerco.AddReportHeader("Compared" & Space(1) & objreportSelectionInfo.CompareResource & "(s)", objreportSelectionInfo.AbsoluteTargetFile)

                    Else
                        oManagerco.AddReportHeader("Reference", objreportSelectionInfo.AbsoluteReferenceFile)
                        oManagerco.AddReportHeader("Compared", objreportSelectionInfo.AbsoluteTargetFile)

                    End If
                    ' Export-all builds a single table of all change types through
                    ' CollectAllChangesComparedRecords, instead of one table from ComparedDataset.
                    If strRecordType = _EXPORTALL_TYPE Then
                        oManagerco.CreateReportUsingDataTable(CollectAllChangesComparedRecords(objreportSelectionInfo))

                    Else
                        If strRecordType = _ADDED_TYPE Then
                            oManagerco.AddReportHeader("RECORD TYPE", "ADDED RECORDS")
                            If objreportSelectionInfo.ComparedDataset.Tables(_ADDED_TYPE).Columns.Count > 0 Then
                                For Each dr As DataRow In objreportSelectionInfo.ComparedDataset.Tables(_ADDED_TYPE).Rows
                                    Dim s As String = String.Empty
                                    ' Column 0 holds a full path. The file-path alias column is
                                    ' overwritten with just the file name so the report shows
                                    ' short names.
                                    s = dr.Item(0)
                                    dr.Item(_FILE_PATH_COLUMN_ALIAS) = Path.GetFileName(s)
                                Next
                            End If
                        ElseIf strRecordType = _DELETED_TYPE Then
                            oManagerco.AddReportHeader("RECORD TYPE", "DELETED RECORDS")
                            If objreportSelectionInfo.ComparedDataset.Tables(_DELETED_TYPE).Columns.Count > 0 Then
                                For Each dr As DataRow In objreportSelectionInfo.ComparedDataset.Tables(_DELETED_TYPE).Rows
                                    Dim s As String = String.Empty
                                    s = dr.Item(0)
                                    dr.Item(_FILE_PATH_COLUMN_ALIAS) = Path.GetFileName(s)
                                Next
                            End If
                        ElseIf strRecordType = _MODIFIED_TYPE Then
                            oManagerco.AddReportHeader("RECORD TYPE", "MODIFIED RECORDS")
                            If objreportSelectionInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Columns.Count > 0 Then
                                For Each dr As DataRow In objreportSelectionInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows
                                    Dim s As String = dr.Item(0)
                                    dr.Item(_FILE_PATH_COLUMN_ALIAS) = Path.GetFileName(s)
                                Next
                            End If
                        End If
                        ' strRecordType now holds the internal table name, so it picks the same
                        ' table whose rows were just rewritten.
                        oManagerco.CreateReportUsingDataTable(objreportSelectionInfo.ComparedDataset.Tables(strRecordType))
                    End If
                    oManagerco.LoadReportViewer()
                    ' Output goes to an "Export" subfolder of strExportPath, named after the
                    ' report with the target folder name in brackets, for example "orders [Run2]".
                    oManagerco.Export(Path.Combine(strExportPath, "Export"), objreportSelectionInfo.AbsoluteReport & " [" & Path.GetFileName(tmpItm) & "]", strFormat, False, "")
                    oManagerco = Nothing
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)

        Finally
            objreportSelectionInfo = Nothing
            ' The folder list is cleared in Finally, whether the exports succeed or an error is
            ' logged.
            folderlistReferenceMultiple.Clear()
        End Try
    End Sub

End Class
