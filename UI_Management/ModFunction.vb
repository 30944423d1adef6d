Option Explicit On
Imports System.Data
Imports Pelvera.Office.Application.Logging
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Imports System.Reflection


''' <summary>
''' Holds the shared state and helpers for a report-comparison window: it sets up the log writer,
''' runs comparisons through the report-analyzer manager, counts the data lines of the compared
''' files, and maintains the comparison history and settings XML files.
''' InitializeProductErrorLogWriter has to run first, because most methods catch their own errors,
''' write them to ErrorLog.ActiveErrorLogWriter, and return an empty, False or zero result instead
''' of throwing. Public fields carry results between calls: a successful comparison fills the
''' primary-key and field-name lists and the record counters that callers read afterwards. Product
''' selects both the line-counting rule and the table read from ComparisonSettings.xml and
''' applicationsettings.xml, so it must be set before counting or lookups. Copyselecteditems trims
''' the history and then lets SpaceCleanup delete result files that are no longer listed.
''' </summary>
Module ModFunction
    ''' <summary>
    ''' Backing field for ApplicationUACPath. It starts as the application folder, and the settings
    ''' and history XML files are always read from the application folder, whatever this path is
    ''' later set to.
    ''' </summary>
    Public _appdatapath As String = My.Application.Info.DirectoryPath
    ''' <summary>
    ''' Defaults to the application folder and can be replaced by a per-user path. The custom
    ''' compare and output display pass it to the manager.
    ''' </summary>
    Public Property ApplicationUACPath() As String
        Get
            Return _appdatapath
        End Get
        Set(ByVal value As String)
            _appdatapath = value
        End Set
    End Property
    
    ''' <summary>
    ''' The history file of past comparisons. It is trimmed to the newest 50 rows by
    ''' Copyselecteditems.
    ''' </summary>
    Public comparedfilepath = My.Application.Info.DirectoryPath & "\" & "ComparedFilesList.xml"
    ''' <summary>
    ''' Result file paths to keep. Copyselecteditems fills it from the trimmed history, and
    ''' SpaceCleanup empties it when it finishes, so it only holds entries between those two calls.
    ''' </summary>
    Private toretainfilelist As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Used as the caption of every message box here and as both product name properties of the log
    ''' writer.
    ''' </summary>
    Public Const _productLongName As String = "ARK Analyzer Tool"
    ''' <summary>
    ''' Log file path handed to each manager. CompareFiles and ShowComparisonHistory fill it from
    ''' the active log writer when it is empty; the other methods that create a manager use it as it
    ''' stands.
    ''' </summary>
    Public _logFileName As String = String.Empty
    ''' <summary>
    ''' Row count of the history file. Only HistoryCount writes it, and Copyselecteditems reads it
    ''' to decide whether to trim.
    ''' </summary>
    Public _totalHistoryrecordpresent As Long = 0
    Public Const ProductVersionNo As String = " v1.0"
    ''' <summary>
    ''' Selects both the counting rules and the table read from the settings XML files. An empty or
    ''' unknown value falls through to the default rules.
    ''' </summary>
    Public Product As String = Nothing
    ''' <summary>
    ''' GetProduct fills this from the settings file. The counting and lookup methods read Product
    ''' instead, and GetProduct does not change Product.
    ''' </summary>
    Public CurrentProduct As String = Nothing
    ''' <summary>
    ''' Result files here that are not listed in the history are deleted by SpaceCleanup.
    ''' </summary>
    Public Resultfile_folder_Path As String = My.Application.Info.DirectoryPath & "\" & "Results"
    Public isDialogCanceled As Boolean = False
    ''' <summary>
    ''' Keys and field names from the last successful manager call. CompareFiles,
    ''' CompareFiles_CustomCompare, ShowComparedOutput and UpdateDataInGridView replace them only on
    ''' success, so a failed call leaves the previous values in place.
    ''' </summary>
    Public _primaryKeysList As String()
    ''' <summary>
    ''' Non-empty data-line counts from GetTotalLinesOfRecordsProcessed, one for the target file and
    ''' one for the reference file.
    ''' </summary>
    Public _totalTargetFilesRecordProcessed As Long
    Public _totalReferenceFileRecordProcessed As Long
    ''' <summary>
    ''' Only HistoryGetTotalLinesOfRecordsProcessed sets these. _historyReftotal holds the reference
    ''' count and _historytartotal the target count.
    ''' </summary>
    Public _historyReftotal As Long
    Public _historytartotal As Long
    ''' <summary>
    ''' Kept in the module as well as returned, so the last compare-all count can still be read
    ''' after the call.
    ''' </summary>
    Public _CompareallTargetCount As Long
    Public _listOfReferenceFileFieldName As List(Of String)
    Public _exportTargetcount As Long
    Public _targetRecordCount As Long
    Friend productSelected As String = Nothing
    Friend selectedReport As String = String.Empty
    Public Const _ADDED_VALUES As String = "Added Records"
    Public Const _DELETED_VALUES As String = "Deleted Records"
    Public Const _MODIFIED_VALUES As String = "Modified Records"
    Public Const _SUMMARY_DETAILS As String = "Summary"
    Public Const _SHOW_ALL As String = "Show All"
    
    ''' <summary>
    ''' Every other method logs through ErrorLog.ActiveErrorLogWriter, so this runs before them.
    ''' Returns True only when all properties were set. Any failure is shown to the user and returns
    ''' False.
    ''' </summary>
    Function InitializeProductErrorLogWriter() As Boolean
        Dim writer As IErrorLogWriter
        Dim f As LogFileType
        Dim result As Boolean = False

        Try
            ' The settings below go to ErrorLog.ActiveErrorLogWriter, the shared writer the rest
            ' of the module logs through.
            writer = ErrorLog.CreateErrorLogWriter(f)
            ErrorLog.ActiveErrorLogWriter.ProductLongName = _productLongName
            ErrorLog.ActiveErrorLogWriter.ProductName = _productLongName
            ErrorLog.ActiveErrorLogWriter.ProductVersion = ProductVersionNo
            ' This overload puts the Log folder under the startup folder; the other overload takes
            ' the base folder as an argument.
            ErrorLog.ActiveErrorLogWriter.ErrorLogPath = Application.StartupPath + "\Log"
            ' result becomes True only after the last property is set, so a throw at any step
            ' above leaves it False.
            result = True
        Catch efo As FileOpenFailedException
            ' Failures go to a dialog rather than the log. The two specific log exceptions are
            ' caught before the general one, so each gets its own message.
            MessageBox.Show("ARK Analyzer Tool is unable to proceed." + vbCrLf + vbCrLf + _
                            "The following error occurred while opening error log file:" + vbCrLf + _
                            efo.Message, _productLongName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ehcf As HeaderCheckingFailedException
            MessageBox.Show("ARK Analyzer Tool is unable to proceed." + vbCrLf + vbCrLf + _
                            "The following error occurred while retrieving log file header information:" + vbCrLf + _
                            ehcf.Message, _productLongName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show("ARK Analyzer Tool is unable to proceed." + vbCrLf + vbCrLf + _
                            "The following error occurred while creating error log file:" + vbCrLf + _
                            ex.Message, _productLongName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Same steps as the parameterless overload. The Log folder is joined to appdatapath with a
    ''' plain backslash, so a path that already ends in a backslash produces a doubled separator.
    ''' </summary>
    Function InitializeProductErrorLogWriter(ByVal appdatapath As String) As Boolean
        Dim writer As IErrorLogWriter
        Dim f As LogFileType
        Dim result As Boolean = False

        Try
            writer = ErrorLog.CreateErrorLogWriter(f)
            ErrorLog.ActiveErrorLogWriter.ProductLongName = _productLongName
            ErrorLog.ActiveErrorLogWriter.ProductName = _productLongName
            ErrorLog.ActiveErrorLogWriter.ProductVersion = ProductVersionNo
            ' This overload puts the Log folder under the given path instead of the startup
            ' folder.
            ErrorLog.ActiveErrorLogWriter.ErrorLogPath = appdatapath + "\Log"
            result = True
        Catch efo As FileOpenFailedException
            MessageBox.Show("ARK Analyzer Tool is unable to proceed." + vbCrLf + vbCrLf + _
                            "The following error occurred while opening error log file:" + vbCrLf + _
                            efo.Message, _productLongName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ehcf As HeaderCheckingFailedException
            MessageBox.Show("ARK Analyzer Tool is unable to proceed." + vbCrLf + vbCrLf + _
                            "The following error occurred while retrieving log file header information:" + vbCrLf + _
                            ehcf.Message, _productLongName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show("ARK Analyzer Tool is unable to proceed." + vbCrLf + vbCrLf + _
                            "The following error occurred while creating error log file:" + vbCrLf + _
                            ex.Message, _productLongName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns an empty string when the file does not exist or cannot be read. The format gives the
    ''' weekday name, the short month, day, year, 24-hour time and then an AM/PM marker.
    ''' </summary>
    Function GetFileLastModifiedTime(ByVal filePath As String) As String
        Dim fileLastModifiedTime As String
        Dim objFileInfo As FileInfo = Nothing

        fileLastModifiedTime = String.Empty
        Try
            ' A missing file is not an error here: the method returns an empty string without
            ' logging.
            If (File.Exists(filePath)) Then
                objFileInfo = New FileInfo(filePath)
                ' Refresh makes sure the write time is read from disk now rather than from cached
                ' data.
                objFileInfo.Refresh()

                ' Day and month names and the AM/PM marker follow the current culture. Because the
                ' hour uses HH, the marker appears next to a 24-hour value, so 14:00 shows with PM
                ' and 09:00 with AM.
                fileLastModifiedTime = Format(objFileInfo.LastWriteTime, "dddd,MMM d yyyy HH:mm:ss tt")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            If (objFileInfo IsNot Nothing) Then
                objFileInfo = Nothing
            End If
        End Try

        Return fileLastModifiedTime
    End Function

    ''' <summary>
    ''' Runs the comparison, then loads the primary keys and field names, then counts records.
    ''' Returns reportSelInfo only when all three succeed, and Nothing otherwise.
    ''' </summary>
    Function CompareFiles(Optional ByVal referenceFile As String = Nothing, _
                          Optional ByVal targetFile As String = Nothing, _
                          Optional ByVal reportSelInfo As String = Nothing, _
                          Optional ByVal product As String = Nothing) As String
        Dim compareManager As Pelvera.ReportAnalyzer.Manager = Nothing
        Dim isSuccess As Boolean = False
        Dim filterSelInfo As String = Nothing

        Try
            ' The log file name is taken from the active writer only once; later calls that share
            ' _logFileName reuse it.
            If _logFileName = String.Empty Then _logFileName = ErrorLog.ActiveErrorLogWriter.ErrorLogFile
            ' This only logs. The comparison goes on even when the log file does not exist.
            If (Not File.Exists(_logFileName)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
            End If
            ' A new manager is built for each call and disposed in Finally, so no comparison state
            ' carries over between calls except through the module fields.
            compareManager = New Pelvera.ReportAnalyzer.Manager(_logFileName)
            ' ApplicationUACPath is the application folder unless a caller has replaced it.
            compareManager.CurrentAppDataPath = ApplicationUACPath
            ' Each step runs only when the one before returned True. The key lookup uses the
            ' reference file's base name, so a reference of C:\In\Sales.txt gives the report name
            ' Sales.
            If (compareManager.DoComparison(referenceFile, targetFile, product, reportSelInfo, False)) Then
                If (compareManager.GetPrimaryKeysList(product, System.IO.Path.GetFileNameWithoutExtension(referenceFile), reportSelInfo)) Then
                    If (GetTotalLinesOfRecordsProcessed(referenceFile, targetFile)) Then
                        ' The module-level key and field lists are replaced only on full success.
                        ' On failure they keep the values from the last successful run.
                        _primaryKeysList = compareManager._listOfPrimaryKeys
                        _listOfReferenceFileFieldName = compareManager._listOfReferenceFileFieldNames
                        ' The return value is the only success signal. A caller that passes
                        ' Nothing for reportSelInfo gets Nothing on success and on failure alike,
                        ' so it cannot tell the two apart.
                        filterSelInfo = reportSelInfo
                        isSuccess = True
                    End If
                End If
            End If
        Catch ex As Exception
            isSuccess = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            If (compareManager IsNot Nothing) Then
                ' The manager's list fields are cleared before Dispose. The module fields assigned
                ' above keep their own references and are not affected.
                compareManager._listOfPrimaryKeys = Nothing
                compareManager._listOfReferenceFileFieldNames = Nothing
                compareManager.Dispose()
                compareManager = Nothing
            End If
        End Try

        Return filterSelInfo
    End Function
    ''' <summary>
    ''' Same as CompareFiles, except the manager is given ApplicationUACPath before comparing.
    ''' </summary>
    Function CompareFiles_CustomCompare(Optional ByVal referenceFile As String = Nothing, _
                         Optional ByVal targetFile As String = Nothing, _
                         Optional ByVal reportSelInfo As String = Nothing, _
                         Optional ByVal product As String = Nothing) As String
        Dim compareManager As Pelvera.ReportAnalyzer.Manager = Nothing
        Dim isSuccess As Boolean = False
        Dim filterSelInfo As String = Nothing

        Try
            ' Unlike CompareFiles, this never fills _logFileName from the log writer. It uses
            ' whatever an earlier call stored there, and an empty name goes to the manager as is.
            If (Not File.Exists(_logFileName)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
            End If
            compareManager = New Pelvera.ReportAnalyzer.Manager(_logFileName)
            compareManager.CurrentAppDataPath = ApplicationUACPath
            If (compareManager.DoComparison(referenceFile, targetFile, product, reportSelInfo, False)) Then
                If (compareManager.GetPrimaryKeysList(product, System.IO.Path.GetFileNameWithoutExtension(referenceFile), reportSelInfo)) Then
                    If (GetTotalLinesOfRecordsProcessed(referenceFile, targetFile)) Then
                        _primaryKeysList = compareManager._listOfPrimaryKeys
                        _listOfReferenceFileFieldName = compareManager._listOfReferenceFileFieldNames
                        filterSelInfo = reportSelInfo
                        isSuccess = True
                    End If
                End If
            End If
        Catch ex As Exception
            isSuccess = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            If (compareManager IsNot Nothing) Then
                compareManager._listOfPrimaryKeys = Nothing
                compareManager._listOfReferenceFileFieldNames = Nothing
                compareManager.Dispose()
                compareManager = Nothing
            End If
        End Try

        Return filterSelInfo
    End Function
    ''' <summary>
    ''' Counts the non-empty data lines of both files with the rule chosen by Product. Returns True
    ''' when both passes finish or a file is absent, and False after a logged exception.
    ''' </summary>
    Function GetTotalLinesOfRecordsProcessed(ByVal referenceFile As String, ByVal targetFile As String) As Boolean
        Dim isSuccess As Boolean = False
        Dim totalToRemove As Long = 0
        Try
            ' The number of lines to skip is looked up by the reference file's name and applied to
            ' both the target and the reference file.
            totalToRemove = Get_To_Remove_Lines(System.IO.Path.GetFileNameWithoutExtension(referenceFile))

            If File.Exists(targetFile) Then
                ' The counter is reset only when the file exists. For a missing file it keeps its
                ' previous value and the method still returns True.
                _totalTargetFilesRecordProcessed = 0

                ' Opening and closing the file first makes a locked or unreadable file fail here,
                ' into the Catch, before any counting starts.
                File.OpenRead(targetFile).Close()
                ' Line_No is the zero-based index of the line just read. It grows on every line,
                ' empty or not, so empty lines still use up the skip range.
                Dim Line_No As Integer = 0
                Dim line As String
                Dim SpaceLine_Counter As Integer = 0
                Dim reader1 As System.IO.StreamReader = Nothing
                reader1 = System.IO.File.OpenText(targetFile)
                Do
                    line = reader1.ReadLine
                    ' Only ARKSP is counted differently. ARKWE, ARKAD and any other value,
                    ' including Nothing, use the same skip-by-line-number rule as the Else branch.
                    If Product = "ARKWE" Or Product = "ARKAD" Then
                        If line IsNot Nothing AndAlso line <> "" Then
                            ' Lines with index 0 up to totalToRemove are skipped, which is
                            ' totalToRemove plus one lines. Example: a skip value of 2 on the
                            ' lines H1, H2, H3, A, (empty), B skips indexes 0 to 2, counts A at
                            ' index 3 and B at index 5, and gives 2.
                            If (Line_No > totalToRemove) Then
                                _totalTargetFilesRecordProcessed = _totalTargetFilesRecordProcessed + 1
                            End If
                        End If
                    ElseIf Product = "ARKSP" Then
                        ' Lines are counted only after the second empty line, and never the line
                        ' right after it. The counter moves 2 to 3 on that next line, then 3 to 4
                        ' on the one after, and only above 3 are non-empty lines counted. Example:
                        ' header, empty, header, empty, X, R1, R2 gives 2, with X skipped. Empty
                        ' lines later on are passed over but do not stop the count. The
                        ' ComparisonSettings.xml skip value is not used here.
                        If SpaceLine_Counter = 3 Then
                            SpaceLine_Counter = SpaceLine_Counter + 1
                        End If
                        If SpaceLine_Counter = 2 Then
                            SpaceLine_Counter = SpaceLine_Counter + 1
                        End If
                        ' At end of file line is Nothing, which the = operator treats as equal to
                        ' "", so the counter also moves on the last pass; the IsNot Nothing check
                        ' below keeps that pass from counting. A file with fewer than two empty
                        ' lines counts 0.
                        If line = "" Then
                            SpaceLine_Counter = SpaceLine_Counter + 1
                        End If
                        If SpaceLine_Counter > 3 Then
                            If line IsNot Nothing AndAlso line <> "" Then
                                _totalTargetFilesRecordProcessed = _totalTargetFilesRecordProcessed + 1
                            End If
                        End If
                    Else
                        If line IsNot Nothing AndAlso line <> "" Then
                            If (Line_No > totalToRemove) Then
                                _totalTargetFilesRecordProcessed = _totalTargetFilesRecordProcessed + 1
                            End If
                        End If
                    End If


                    ' The loop ends after the pass in which ReadLine returns Nothing, so that
                    ' final pass still goes through the branches above.
                    Line_No = Line_No + 1
                Loop Until line Is Nothing
                reader1.Close()
            End If

            ' The reference file follows the same three rules with its own counters, and it uses
            ' the skip value found from its own name, the same value applied to the target.
            If File.Exists(referenceFile) Then
                _totalReferenceFileRecordProcessed = 0

                File.OpenRead(referenceFile).Close()
                Dim line1 As String = Nothing
                Dim Line_No1 As Integer = 0
                Dim SpaceLine_Counter1 As Integer = 0
                Dim reader2 As System.IO.StreamReader = Nothing
                reader2 = System.IO.File.OpenText(referenceFile)
                Do
                    line1 = reader2.ReadLine
                    If Product = "ARKWE" Or Product = "ARKAD" Then
                        If line1 IsNot Nothing AndAlso line1 <> "" Then
                            If (Line_No1 > totalToRemove) Then
                                _totalReferenceFileRecordProcessed = _totalReferenceFileRecordProcessed + 1
                            End If
                        End If
                    ElseIf Product = "ARKSP" Then
                        If SpaceLine_Counter1 = 3 Then
                            SpaceLine_Counter1 = SpaceLine_Counter1 + 1
                        End If
                        If SpaceLine_Counter1 = 2 Then
                            SpaceLine_Counter1 = SpaceLine_Counter1 + 1
                        End If
                        If line1 = "" Then
                            SpaceLine_Counter1 = SpaceLine_Counter1 + 1
                        End If
                        If SpaceLine_Counter1 > 3 Then
                            If line1 IsNot Nothing AndAlso line1 <> "" Then
                                _totalReferenceFileRecordProcessed = _totalReferenceFileRecordProcessed + 1
                            End If
                        End If
                    Else
                        If line1 IsNot Nothing AndAlso line1 <> "" Then
                            If (Line_No1 > totalToRemove) Then
                                _totalReferenceFileRecordProcessed = _totalReferenceFileRecordProcessed + 1
                            End If
                        End If
                    End If
                    Line_No1 = Line_No1 + 1
                Loop Until line1 Is Nothing
                reader2.Close()
            End If
            isSuccess = True
        Catch ex As Exception
            ' The counter of the file being read was reset before reading began, so after an
            ' exception it holds a partial count.
            isSuccess = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

        Return isSuccess
    End Function
    'Find the Total Number of Line in the History Reference File and Target File
    Function HistoryGetTotalLinesOfRecordsProcessed(ByVal referenceFile As String, ByVal targetFile As String) As Boolean
        ' Uses the same counting rules and skip lookup as GetTotalLinesOfRecordsProcessed, but
        ' writes to the history counters, so counting a history entry leaves the current
        ' comparison's counts untouched.
        Dim isSuccess As Boolean = False
        Dim totalToRemove As Long = 0
        Try
            ' The skip value and counting rule depend on Product at call time, so an entry saved
            ' under another product is counted with the current product's table and rule.
            totalToRemove = Get_To_Remove_Lines(System.IO.Path.GetFileNameWithoutExtension(referenceFile))

            If File.Exists(targetFile) Then
                _historytartotal = 0

                File.OpenRead(targetFile).Close()
                Dim Line_No As Integer = 0
                Dim line As String
                Dim SpaceLine_Counter As Integer = 0
                Dim reader1 As System.IO.StreamReader = Nothing
                reader1 = System.IO.File.OpenText(targetFile)
                Do
                    line = reader1.ReadLine
                    If Product = "ARKWE" Or Product = "ARKAD" Then
                        If line IsNot Nothing AndAlso line <> "" Then
                            If (Line_No > totalToRemove) Then
                                _historytartotal = _historytartotal + 1
                            End If
                        End If
                    ElseIf Product = "ARKSP" Then
                        If SpaceLine_Counter = 3 Then
                            SpaceLine_Counter = SpaceLine_Counter + 1
                        End If
                        If SpaceLine_Counter = 2 Then
                            SpaceLine_Counter = SpaceLine_Counter + 1
                        End If
                        If line = "" Then
                            SpaceLine_Counter = SpaceLine_Counter + 1
                        End If
                        If SpaceLine_Counter > 3 Then
                            If line IsNot Nothing AndAlso line <> "" Then
                                _historytartotal = _historytartotal + 1
                            End If
                        End If
                    Else
                        If line IsNot Nothing AndAlso line <> "" Then
                            If (Line_No > totalToRemove) Then
                                _historytartotal = _historytartotal + 1
                            End If
                        End If
                    End If


                    Line_No = Line_No + 1
                Loop Until line Is Nothing
                reader1.Close()
            End If

            If File.Exists(referenceFile) Then
                _historyReftotal = 0

                File.OpenRead(referenceFile).Close()
                Dim line1 As String = Nothing
                Dim Line_No1 As Integer = 0
                Dim SpaceLine_Counter1 As Integer = 0
                Dim reader2 As System.IO.StreamReader = Nothing
                reader2 = System.IO.File.OpenText(referenceFile)
                Do
                    line1 = reader2.ReadLine
                    If Product = "ARKWE" Or Product = "ARKAD" Then
                        If line1 IsNot Nothing AndAlso line1 <> "" Then
                            If (Line_No1 > totalToRemove) Then
                                _historyReftotal = _historyReftotal + 1
                            End If
                        End If
                    ElseIf Product = "ARKSP" Then
                        If SpaceLine_Counter1 = 3 Then
                            SpaceLine_Counter1 = SpaceLine_Counter1 + 1
                        End If
                        If SpaceLine_Counter1 = 2 Then
                            SpaceLine_Counter1 = SpaceLine_Counter1 + 1
                        End If
                        If line1 = "" Then
                            SpaceLine_Counter1 = SpaceLine_Counter1 + 1
                        End If
                        If SpaceLine_Counter1 > 3 Then
                            If line1 IsNot Nothing AndAlso line1 <> "" Then
                                _historyReftotal = _historyReftotal + 1
                            End If
                        End If
                    Else
                        If line1 IsNot Nothing AndAlso line1 <> "" Then
                            If (Line_No1 > totalToRemove) Then
                                _historyReftotal = _historyReftotal + 1
                            End If
                        End If
                    End If
                    Line_No1 = Line_No1 + 1
                Loop Until line1 Is Nothing
                reader2.Close()
            End If
            isSuccess = True
        Catch ex As Exception
            isSuccess = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

        Return isSuccess
    End Function

    'Find the corresponding HistoryWindow
    Function ShowComparisonHistory(Optional ByVal parent As Object = Nothing) As Boolean
        ' Returns True only when HistoryWindow.ShowHistory accepts the data and the window is
        ' shown. When the history file is missing, the user sees a message and the function ends
        ' without Return, which gives False.
        Dim historyDataSet As New DataSet()
        If _logFileName = String.Empty Then _logFileName = ErrorLog.ActiveErrorLogWriter.ErrorLogFile
        ' The window is created before the Try, so a failure in its constructor is not caught
        ' here.
        Dim nshwindow As New HistoryWindow(_logFileName)
        Dim compareManager As Pelvera.ReportAnalyzer.Manager = Nothing

        Try
            If (Not File.Exists(_logFileName)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
            End If
            'Display the History Dialog
            If (File.Exists((Path.Combine(My.Application.Info.DirectoryPath, "ComparedFilesList.xml")))) Then
                ' Always read from the application folder, which is the same file as
                ' comparedfilepath, whatever ApplicationUACPath holds.
                historyDataSet.ReadXml(Path.Combine(My.Application.Info.DirectoryPath, "ComparedFilesList.xml"))

                If (nshwindow.ShowHistory(historyDataSet, Product)) Then
                    ' parent must be a Form or Nothing. Any other type makes the cast throw, which
                    ' is logged.
                    nshwindow.MdiParent = CType(parent, Form)
                    nshwindow.Show()
                    Return True
                End If
            Else
                MessageBox.Show("There are no compared results available. Use Comparison wizard to compare reports.", _productLongName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
            Return False
        Finally
            If (compareManager IsNot Nothing) Then
                compareManager.Dispose()
            End If
        End Try
    End Function
    'Copy the selected Items 
    Function Copyselecteditems() As Boolean
        ' Trims the history file to its last 50 rows in file order, rewrites it, then deletes
        ' result files that are no longer listed. The function reaches no Return on any path, so
        ' its value is False in each case; callers see its effect only in the files.
        Dim dataset1 As New DataSet()
        Dim thisDataSet As New DataSet()
        ' Old rows are copied by position 0 to 6 into these columns, so the history file must keep
        ' its columns in this order for the copy to line up.
        Dim sourceTable1 As DataTable = New DataTable("List")
        sourceTable1.Clear()
        sourceTable1.Columns.Add("Report_Name")
        sourceTable1.Columns.Add("Reference_Folder")
        sourceTable1.Columns.Add("Reference_Report_Date")
        sourceTable1.Columns.Add("Compared_Folder")
        sourceTable1.Columns.Add("Compared_Report_Date")
        sourceTable1.Columns.Add("Compared_Results")
        sourceTable1.Columns.Add("Compared_Results_Generated_on")
        sourceTable1.Columns.Add()
        Dim counter As Long = 0
        Dim Index As Long = 0
        Dim Skip As Long = 0
        ' Cleared first so that paths gathered by an earlier run that stopped before SpaceCleanup
        ' do not carry over.
        toretainfilelist.Clear()
        Try
            If (File.Exists(comparedfilepath)) Then
                thisDataSet.ReadXml(comparedfilepath)
                ' An existing file with an empty first table only logs a message. A file with no
                ' table at all throws on Tables(0), and that error is logged.
                If thisDataSet.Tables(0).Rows.Count > 0 Then
                    ' HistoryCount re-reads the same file, so Skip matches the row count of the
                    ' table just loaded.
                    HistoryCount()
                    Skip = _totalHistoryrecordpresent
                    ' The history is trimmed only when it holds more than 50 rows. At 50 or fewer,
                    ' nothing is rewritten and no result files are deleted.
                    If Skip > 50 Then
                        ' Skip becomes the number of oldest rows to drop, so exactly the newest 50
                        ' rows stay. Example: 73 rows gives Skip 23, and rows 23 to 72 are kept.
                        Skip = Skip - 50
                        For Each row As DataRow In thisDataSet.Tables(0).Rows
                            ' counter numbers every old row from 0, while Index numbers only the
                            ' copied rows, so Index is the row's position in the new table.
                            If counter >= Skip Then
                                sourceTable1.Rows.Add()
                                sourceTable1.Rows(Index)(0) = row(0).ToString
                                sourceTable1.Rows(Index)(1) = row(1).ToString
                                sourceTable1.Rows(Index)(2) = row(2).ToString
                                sourceTable1.Rows(Index)(3) = row(3).ToString
                                sourceTable1.Rows(Index)(4) = row(4).ToString
                                sourceTable1.Rows(Index)(5) = row(5).ToString
                                ' Column 5 (Compared_Results) holds the result file path. Only
                                ' files listed here survive SpaceCleanup, so this must be filled
                                ' before SpaceCleanup runs.
                                toretainfilelist.Add(row(5).ToString.Replace("\", IO.Path.DirectorySeparatorChar))
                                sourceTable1.Rows(Index)(6) = row(6).ToString

                                If Index = 50 Then
                                    Exit For
                                Else
                                    Index = Index + 1
                                End If

                            End If
                            counter = counter + 1
                        Next
                        ' The trimmed table replaces the whole file content. From this point the
                        ' XML holds a single table named "List" with these seven columns in this
                        ' order.
                        thisDataSet.Tables.Clear()
                        thisDataSet.Tables.Add(sourceTable1)
                        ' WriteXml writes the rows without a schema, so later reads infer the
                        ' structure again from the data.
                        thisDataSet.WriteXml(comparedfilepath)
                        ' The added rows are still pending changes, so HasChanges is True here and
                        ' the table is emptied and refilled from the file just written.
                        If thisDataSet.HasChanges = True Then
                            thisDataSet.Tables(0).Clear()
                            thisDataSet.ReadXml(comparedfilepath)
                        End If
                        Dim data1 As DataTable = thisDataSet.Tables(0).GetChanges()

                        ' The cleanup runs only after the trimmed history has been written, so
                        ' every file it keeps is one still listed in the file.
                        SpaceCleanup()
                    End If
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, "Reload the xml file with data")
                End If
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, "The Specified file cannot be found")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        Finally
            thisDataSet.Dispose()
        End Try

    End Function

    'Delete the unnecessary result files
    Private Sub SpaceCleanup()
        ' Deletes each file directly inside Resultfile_folder_Path whose path is not in
        ' toretainfilelist. Subfolders are not searched, and a missing folder makes GetFiles
        ' throw, which is logged.
        Try
            Dim resultFilePath As String
            ' With an empty retain list, nothing is deleted. Otherwise every file in the Results
            ' folder was removed.
            If toretainfilelist.Count = 0 Then
            Else
                For Each resultFilePath In My.Computer.FileSystem.GetFiles(Resultfile_folder_Path)
                    ' The match is an exact, case-sensitive comparison of the full path string. A
                    ' path stored in a different form than GetFiles returns is deleted.
                    If Not (toretainfilelist.Contains(resultFilePath.Replace("\", IO.Path.DirectorySeparatorChar))) Then
                        ' Deletion is permanent and skips the Recycle Bin.
                        My.Computer.FileSystem.DeleteFile(resultFilePath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            ' The list is cleared in every case, so each trim builds its own retain list.
            toretainfilelist.Clear()
        End Try
    End Sub
    'Get the count of records present in the comparedfiles xml file
    Private Sub HistoryCount()
        ' The history file is re-read and its rows counted into _totalHistoryrecordpresent. It
        ' reads 0 when the first table has no columns or no rows.
        Dim dataset1 As New DataSet()
        Try
            ' If ReadXml throws, the reset below is skipped, so _totalHistoryrecordpresent keeps
            ' its earlier value.
            dataset1.ReadXml(comparedfilepath)
            _totalHistoryrecordpresent = 0
            If dataset1.Tables(0).Columns.Count > 0 Then
                If dataset1.Tables(0).Rows.Count > 0 Then
                    For Each row As DataRow In dataset1.Tables(0).Rows
                        _totalHistoryrecordpresent = _totalHistoryrecordpresent + 1
                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            dataset1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Loads the keys and field names for an existing result file without running a new comparison.
    ''' outputFilePath takes the place of reportSelInfo here.
    ''' </summary>
    Function ShowComparedOutput(ByVal referenceFilePath As String, ByVal targetFilePath As String, ByVal outputFilePath As String) As Boolean
        Dim compareManager As Pelvera.ReportAnalyzer.Manager = Nothing
        Dim reportName As String = Nothing

        Try

            If (Not File.Exists(_logFileName)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
            End If
            compareManager = New Pelvera.ReportAnalyzer.Manager(_logFileName)

            compareManager.CurrentAppDataPath = ApplicationUACPath

            ' The report name is the reference file's base name, the same name CompareFiles passes
            ' for that report.
            reportName = Path.GetFileNameWithoutExtension(referenceFilePath)
            ' Product is read from the module field here, while CompareFiles receives the product
            ' as an argument.
            If (compareManager.GetPrimaryKeysList(Product, reportName, outputFilePath)) Then
                _primaryKeysList = compareManager._listOfPrimaryKeys
                _listOfReferenceFileFieldName = compareManager._listOfReferenceFileFieldNames
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
                Return False
            End If
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
            Return False
        Finally

            compareManager.Dispose()

        End Try
    End Function
    'Get the last Number of line to wipe out
    Function Get_To_Remove_Lines(ByVal ReportName As String) As Long
        Dim dataset1 As New DataSet()
        Dim row As System.Data.DataRow
        Dim Catchname As String = ReportName
        Dim totalToRemove As Long = 0
        Try
            If File.Exists((Path.Combine(My.Application.Info.DirectoryPath, "ComparisonSettings.xml"))) Then
                dataset1.ReadXml((Path.Combine(My.Application.Info.DirectoryPath, "ComparisonSettings.xml")))
                For Each row In dataset1.Tables(Product).Rows
                    If String.Equals(row(1).ToString, Catchname) Then
                        ' CLng converts the stored text, rounding fractional text to the nearest
                        ' whole number, so 2.6 becomes 3.
                        totalToRemove = CLng(row(0))
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            dataset1.Dispose()
        End Try
        ' Returns 0 when the file is missing, no row matches, the Product table does not exist, or
        ' column 0 is not a number.
        Return totalToRemove
    End Function
    'Total Target Record Count for Compare all USE
    Function GetTotalLinesOfRecordsProcessedForCOmpareall(ByVal referencefile As String) As Long
        ' Counts one file with the same three rules as GetTotalLinesOfRecordsProcessed and returns
        ' the count. Unlike the other counters, it logs nothing, and a missing file or any failure
        ' gives 0.
        Try

            If File.Exists(referencefile) Then
                _CompareallTargetCount = 0

                File.OpenRead(referencefile).Close()
                Dim line As String = Nothing
                Dim Line_No As Integer = 0
                Dim SpaceLine_Counter As Integer = 0
                Dim reader1 As System.IO.StreamReader = Nothing
                Dim totalToRemove As Long = 0
                totalToRemove = Get_To_Remove_Lines(System.IO.Path.GetFileNameWithoutExtension(referencefile))
                reader1 = System.IO.File.OpenText(referencefile)
                Do
                    line = reader1.ReadLine
                    If Product = "ARKWE" Or Product = "ARKAD" Then
                        If line IsNot Nothing AndAlso line <> "" Then
                            If (Line_No > totalToRemove) Then
                                _CompareallTargetCount = _CompareallTargetCount + 1
                            End If
                        End If
                    ElseIf Product = "ARKSP" Then
                        If SpaceLine_Counter = 3 Then
                            SpaceLine_Counter = SpaceLine_Counter + 1
                        End If
                        If SpaceLine_Counter = 2 Then
                            SpaceLine_Counter = SpaceLine_Counter + 1
                        End If
                        If line = "" Then
                            SpaceLine_Counter = SpaceLine_Counter + 1
                        End If
                        If SpaceLine_Counter > 3 Then
                            If line IsNot Nothing AndAlso line <> "" Then
                                _CompareallTargetCount = _CompareallTargetCount + 1
                            End If
                        End If
                    Else
                        If line IsNot Nothing AndAlso line <> "" Then
                            If (Line_No > totalToRemove) Then
                                _CompareallTargetCount = _CompareallTargetCount + 1
                            End If
                        End If
                    End If


                    Line_No = Line_No + 1
                Loop Until line Is Nothing
                reader1.Close()
            Else
                _CompareallTargetCount = 0
            End If
        Catch ex As Exception
            ' The count is zeroed on error, so a partial count from a failed read is never
            ' returned.
            _CompareallTargetCount = 0

        End Try
        Return _CompareallTargetCount
    End Function
    'Get the Primary Keys and Reference filed names to show in Gridview rather than comparing
    Function UpdateDataInGridView(ByVal referenceFilePath As String, ByVal targetFilePath As String, ByVal outputFilePath As String) As Boolean
        Dim compareManager As Pelvera.ReportAnalyzer.Manager = Nothing
        Dim reportName As String

        Dim isSuccess As Boolean = False
        Try

            If (Not File.Exists(_logFileName)) Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
            End If
            compareManager = New Pelvera.ReportAnalyzer.Manager(_logFileName)
            compareManager.CurrentAppDataPath = ApplicationUACPath
            reportName = Path.GetFileNameWithoutExtension(referenceFilePath)
            ' Same key and field lookup as ShowComparedOutput. No comparison or line counting
            ' runs, so the record counters keep their earlier values.
            If (compareManager.GetPrimaryKeysList(Product, reportName, outputFilePath)) Then
                _primaryKeysList = compareManager._listOfPrimaryKeys
                _listOfReferenceFileFieldName = compareManager._listOfReferenceFileFieldNames
                isSuccess = True
            Else
                isSuccess = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, "Unable to show the compared output. verify the 'ComparisonSettings.xml' file.")
            End If
            ' This Return runs before Finally disposes the manager. After an exception the
            ' function ends without Return and gives False.
            Return isSuccess
        Catch ex As Exception
            isSuccess = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            If (compareManager IsNot Nothing) Then
                compareManager.Dispose()
            End If
        End Try
    End Function
    'Get parent of a report
    Public Function Getparent(ByVal reportselected As String) As String
        Dim pdataset As System.Data.DataSet
        Dim p_row As System.Data.DataRow
        Dim catname, catnameregex As String
        Dim fatherofthenode As String = String.Empty
        Dim catlist As New List(Of String)
        Try
            pdataset = New System.Data.DataSet()
            If File.Exists(Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")) Then
                pdataset.ReadXml(Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml"))
                ' Tables(Product) gives Nothing when no table has that name; the property access
                ' then throws, the error is logged and the result stays empty. A table that lacks
                ' either named column returns an empty string without logging.
                If pdataset.Tables(Product).Columns.Contains("Category") Then
                    If pdataset.Tables(Product).Columns.Contains("Report") Then
                        ' The loops read columns by index, so the lookup depends on column
                        ' positions rather than on the names checked above.
                        For Each p_row In pdataset.Tables(Product).Rows
                            catname = String.Empty
                            catnameregex = String.Empty
                            catname = p_row(2).ToString
                            If Not catlist.Contains(catname) Then
                                catlist.Add(catname)
                            End If
                        Next


                        ' Returns column 2 of the first row whose column 3 equals reportselected
                        ' exactly, case included. Example: a row with Sales in column 2 and
                        ' Monthly in column 3 gives Sales for Monthly; with no match the result is
                        ' empty.
                        For Each p_row In pdataset.Tables(Product).Rows
                            catname = String.Empty
                            catnameregex = String.Empty
                            Dim reportname As String = String.Empty
                            catname = p_row(3).ToString
                            If String.Equals(catname, reportselected) Then
                                fatherofthenode = p_row(2).ToString
                                Exit For
                            End If

                        Next

                    End If
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

        Return fatherofthenode
    End Function
    'to Get the root parent of the report
    Public Function GetRootparent(ByVal reportselected As String) As String
        Dim pdataset As System.Data.DataSet
        Dim p_row As System.Data.DataRow
        Dim catname, catnameregex As String
        Dim fatherofthenode As String = String.Empty
        Dim catlist As New List(Of String)
        Dim removeForSearch As New List(Of String)
        Try
            pdataset = New System.Data.DataSet()
            If File.Exists(Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")) Then
                pdataset.ReadXml(Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml"))
                If pdataset.Tables(Product).Columns.Contains("RootCategory") Then
                    If pdataset.Tables(Product).Columns.Contains("Category") Then
                        If pdataset.Tables(Product).Columns.Contains("Report") Then
                            For Each p_row In pdataset.Tables(Product).Rows
                                catname = String.Empty
                                catnameregex = String.Empty
                                catname = p_row(1).ToString
                                If Not catlist.Contains(catname) Then
                                    catlist.Add(catname)
                                End If
                            Next
                            ' Returns column 1 of the first row whose column 2 equals
                            ' reportselected exactly. A table that lacks any of the three named
                            ' columns returns an empty string without logging.
                            For Each p_row In pdataset.Tables(Product).Rows
                                Dim control As String = String.Empty
                                catname = String.Empty
                                catnameregex = String.Empty
                                control = p_row(2).ToString
                                If String.Equals(control, reportselected) Then
                                    fatherofthenode = p_row(1).ToString
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
        Return fatherofthenode
    End Function
    'Save the given folderpath
    Function RewriteFolderpath(ByVal folderpath As String) As Boolean
        Dim dataset1 As New DataSet
        Dim SelectedFolder As String = folderpath
        Dim Result As Boolean = False
        Dim RegexSelectedFolder As String = Nothing

        Dim mydrivex As DriveInfo = Nothing
        Dim drives As DriveInfo() = DriveInfo.GetDrives
        Try

            ' Nothing returns False. Any other value returns True, even when the settings file is
            ' absent and nothing is written.
            If SelectedFolder IsNot Nothing Then
                dataset1.Dispose()
                If (File.Exists((Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))) Then
                    dataset1.ReadXml((Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))
                    If Not dataset1.Tables.Contains("LastUsedFolder") Then
                        dataset1.Tables.Add("LastUsedFolder")
                    End If
                    If Not dataset1.Tables("LastUsedFolder").Columns.Contains("Folder") Then
                        dataset1.Tables("LastUsedFolder").Columns.Add("Folder")
                    End If
                    ' Rows are cleared before the add, so the table holds a single row, which is
                    ' the row GetDefaultselectedpath reads.
                    dataset1.Tables("LastUsedFolder").Rows.Clear()
                    dataset1.Tables("LastUsedFolder").Rows.Add(SelectedFolder)
                    ' The whole DataSet is written back, so every table read from the file is
                    ' rewritten along with LastUsedFolder.
                    dataset1.WriteXml((Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))
                End If
                Result = True
            End If
            Return Result
        Catch ex As Exception
            ' After a logged exception the function ends without Return, giving False.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            dataset1.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Same behaviour as RewriteFolderpath.
    ''' </summary>
    Function SetSelectedFolderName(ByVal path As String) As Boolean
        Dim dataset1 As New DataSet
        Dim pathname As String = String.Empty
        pathname = path
        Dim Result As Boolean = False
        Try

            ' An empty string passes this check and is stored as the folder.
            If pathname IsNot Nothing Then
                dataset1.Dispose()
                If (File.Exists((System.IO.Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))) Then
                    dataset1.ReadXml((System.IO.Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))
                    If Not dataset1.Tables.Contains("LastUsedFolder") Then
                        dataset1.Tables.Add("LastUsedFolder")
                    End If
                    If Not dataset1.Tables("LastUsedFolder").Columns.Contains("Folder") Then
                        dataset1.Tables("LastUsedFolder").Columns.Add("Folder")
                    End If
                    dataset1.Tables("LastUsedFolder").Rows.Clear()
                    dataset1.Tables("LastUsedFolder").Rows.Add(pathname)
                    dataset1.WriteXml((System.IO.Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))
                End If
                Result = True
            End If
            Return Result
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            dataset1.Dispose()
        End Try
    End Function

    'Function Returns the default path for specifying the result path
    Function GetDefaultselectedpath() As String
        Dim dataset1 As New DataSet
        Dim pathname As String = String.Empty

        Try

            If (File.Exists((Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))) Then
                dataset1.ReadXml((Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))

                ' Table and column names that differ only in case still match here, so this reads
                ' the LastUsedFolder table the setters write. An empty table makes Rows(0) throw,
                ' and the result stays empty.
                If dataset1.Tables.Contains("Lastusedfolder") Then
                    If dataset1.Tables("Lastusedfolder").Columns.Contains("Folder") Then
                        ' Only the first column of the first row is read. The Folder check
                        ' confirms that the column exists, but the value is taken by position.
                        pathname = dataset1.Tables("Lastusedfolder").Rows(0).Item(0).ToString
                    End If
                End If

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            dataset1.Dispose()
        End Try
        Return pathname
    End Function
    ''' <summary>
    ''' Stores a default folder built from the application directory. The drive prefix is replaced
    ''' by the volume label. Example: a volume labelled OS with the app in C:\Tools\Analyzer gives
    ''' "Desktop\My Computer\OS(C:)\Tools\Analyzer".
    ''' </summary>
    Function SetSelectedFolderName() As Boolean
        Dim pathname As String = String.Empty
        Dim dataset1 As New DataSet
        Dim Result As Boolean = False
        Dim drives As DriveInfo() = DriveInfo.GetDrives
        Dim mydrivex As DriveInfo = Nothing
        Dim userpath As String = String.Empty
        Try

            If pathname IsNot Nothing Then
                dataset1.Dispose()
                If (File.Exists((Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))) Then

                    ' Only the drive that holds the application folder is used, and its label is
                    ' read only after the match.
                    For Each Single_drive As DriveInfo In drives
                        Dim DriveString As String = String.Empty
                        DriveString = Single_drive.ToString
                        ' DriveInfo.ToString gives the root, such as "C:\", so this compares with
                        ' the same form that GetPathRoot returns. If no drive matches, userpath
                        ' stays empty.
                        If DriveString = System.IO.Path.GetPathRoot(My.Application.Info.DirectoryPath) Then
                            Dim Label As String = String.Empty
                            ' Mid keeps the first two characters of the root, so C:\ becomes C:.
                            DriveString = Mid(DriveString, 1, 2)
                            Label = Single_drive.VolumeLabel + "(" + DriveString + ")"
                            userpath = My.Application.Info.DirectoryPath
                            ' Replace changes every "C:" in the path, not only the leading one.
                            userpath = userpath.Replace(DriveString, Label)
                            Exit For
                        End If
                    Next
                    ' When no drive matches, this stores just "Desktop\My Computer\" followed by
                    ' an empty path.
                    pathname = "Desktop\My Computer\" + userpath

                    ' The file is read after the path is built, and its whole content is written
                    ' back with LastUsedFolder replaced.
                    dataset1.ReadXml((Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))

                    If Not dataset1.Tables.Contains("LastUsedFolder") Then
                        dataset1.Tables.Add("LastUsedFolder")
                    End If
                    If Not dataset1.Tables("LastUsedFolder").Columns.Contains("Folder") Then
                        dataset1.Tables("LastUsedFolder").Columns.Add("Folder")
                    End If
                    dataset1.Tables("LastUsedFolder").Rows.Clear()
                    dataset1.Tables("LastUsedFolder").Rows.Add(pathname)
                    dataset1.WriteXml((Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))
                End If
                ' Returns True even when the settings file is absent, because the flag is set
                ' outside the file check.
                Result = True
            End If
            Return Result
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            dataset1.Dispose()
        End Try

    End Function
    'Gets the Current Product
    Function GetProduct() As String
        Dim ds1 As New DataSet
        ' Reset first, so a missing file, table or column, or any error, gives an empty string.
        CurrentProduct = String.Empty
        Try
            If (File.Exists((Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))) Then
                ds1.ReadXml((Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")))

                If ds1.Tables.Contains("Product") Then
                    ' The column check looks for LastusedProduct, but the value comes from the
                    ' first column of the first row. An empty table makes Rows(0) throw, and that
                    ' is logged.
                    If ds1.Tables("product").Columns.Contains("LastusedProduct") Then
                        CurrentProduct = ds1.Tables("Product").Rows(0).Item(0).ToString
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            ds1.Dispose()
        End Try
        Return CurrentProduct
    End Function
End Module
