' Compares a reference report file with a target report file and writes the rows that occur
' exactly once across the two files to a CSV file under a Results folder, keeping an XML history
' so that an unchanged pair reuses its earlier result. DoComparison drives the flow.
' InitializeSettings loads the history, and IsValidInput and SetFilesToBeCompared capture the
' paths and write times. IsAlreadyComparedFiles then either reuses a stored result, reloading keys
' through GetPrimaryKeysList, or a Processor writes processed copies that CompareFiles queries
' through the Jet text driver. CompareFiles writes the result with WriteToCsv, fills empty key
' values with a hyphen and appends a history row. The private steps share state through the class
' fields rather than arguments, so they depend on running in that order, and each failure is
' logged through WriteToLog and turned into a False result.
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Imports System.Data.OleDb
Imports Pelvera.ReportProcessor

''' <summary>
''' Holds the state of one comparison at a time: the current pair's paths and write times, the
''' processed copies, the primary keys and field names, and the output path. Most private methods
''' read these fields instead of taking arguments, so they must run in the order DoComparison calls
''' them. Dispose releases the two datasets.
''' </summary>
Public Class Manager
    Implements IDisposable


#Region "Private Members"
    ''' <summary>
    ''' Base folder for the history XML, the Results folder and the settings lookup.
    ''' InitializeSettings and GetPrimaryKeysList read it, so it must be set through
    ''' CurrentAppDataPath before DoComparison runs.
    ''' </summary>
    Public _CurrentAppdatapath As String = String.Empty
    ''' <summary>
    ''' Holds the ComparedData table filled from the comparison query in PrepareComparedFile. It is
    ''' replaced by a new DataSet before each fill rather than reused.
    ''' </summary>
    Private _resultDataSet As DataSet = Nothing
    ''' <summary>
    ''' History of earlier comparisons read from the XML list. It stays Nothing when
    ''' InitializeSettings had to create the file; IsAlreadyComparedFiles then finds no match, and
    ''' UpdateComparedFilesList loads the list on demand.
    ''' </summary>
    Private _comparedFilesListDataSet As DataSet = Nothing
    ''' <summary>
    ''' Copy of the application data path; the Results folder for output CSV files is created
    ''' beneath it.
    ''' </summary>
    Private _componentPath As String
    Private _referenceFilePath As String
    Private _referenceFileName As String
    Private _referenceFileFolderName As String
    Private _targetFilePath As String
    Private _targetFileName As String
    ''' <summary>
    ''' Captured in SetFilesToBeCompared. Their text form is matched against and stored in the
    ''' history, so a changed input file forces a new comparison.
    ''' </summary>
    Private _refFileLastWriteTime As DateTime
    Private _targetFileLastWriteTime As DateTime
    ''' <summary>
    ''' Result CSV path. It is set from the history on a reuse, from PrepareOutputFilePath on a new
    ''' comparison, and moved by WriteToCsv whenever the chosen name is already taken.
    ''' </summary>
    Private _outputFilePath As String
    Private _comparedFilesListPath As String
    Private Const _COMPARED_FILES_LIST_NAME As String = "ComparedFilesList.xml"
    ''' <summary>
    ''' These two aliases name the first two columns the comparison query produces, which tag each
    ''' row with its source folder and that file's write time. GetPrimaryKeysList strips them back
    ''' off when it reads field names from a stored result file.
    ''' </summary>
    Private Const _FILE_PATH_COLUMN_ALIAS As String = "Compared Folder Name"
    Private Const _FOLDER_DATE_COLUMN_ALIAS As String = "Report Date and Time"
    Private Const _OUTPUT_FILE_FOLDER_NAME As String = "Results"
    Protected disposed As Boolean = False
    ''' <summary>
    ''' Paths of the processed copies. They are assigned only through the Processor call in
    ''' GetProcessedFiles, read by the query steps, and removed by DeleteProcessedFiles.
    ''' </summary>
    Private _processedReferenceFilePath As String
    Private _processedTargetFilePath As String
    Private _showMessages As Boolean
    ''' <summary>
    ''' Key column names for the current report, filled by the Processor on a new comparison or by
    ''' GetPrimaryKeysList on a reused one. The result must contain each of these columns, and their
    ''' empty values are replaced with a hyphen.
    ''' </summary>
    Public _listOfPrimaryKeys As String() = Nothing
    ''' <summary>
    ''' Header names of the reference file, without empty names. On a new comparison they become the
    ''' selected columns and the grouping key of the comparison query.
    ''' </summary>
    Public _listOfReferenceFileFieldNames As List(Of String) = Nothing
    ''' <summary>
    ''' Log file used by WriteToLog; nothing is logged when this file does not exist.
    ''' </summary>
    Private _errorLogFilePath As String


    Private Sub New_orginal_3_5_2010(ByVal errorLogFileName As String)
        _errorLogFilePath = errorLogFileName
        _componentPath = My.Application.Info.DirectoryPath
        _comparedFilesListPath = _componentPath + "\" + _COMPARED_FILES_LIST_NAME

        If IO.File.Exists(_comparedFilesListPath) = False Then
            CreateComparedFilesList(_comparedFilesListPath)
        Else
            LoadComparedFilesList(_comparedFilesListDataSet, _comparedFilesListPath)
        End If
    End Sub
    Public Property CurrentAppDataPath() As String
        Get
            Return _CurrentAppdatapath
        End Get
        Set(ByVal value As String)
            _CurrentAppdatapath = value
        End Set
    End Property
    ''' <summary>
    ''' Only stores the log path. InitializeSettings does the file-system work and is run at the
    ''' start of each DoComparison.
    ''' </summary>
    Public Sub New(ByVal errorLogFileName As String)
        _errorLogFilePath = errorLogFileName
    End Sub


    ''' <summary>
    ''' Points the component path and history file at the given folder, then either creates an empty
    ''' history file or reloads the existing one. Reloading on each comparison picks up entries
    ''' written since the last call.
    ''' </summary>
    Public Sub InitializeSettings(ByVal appdatapath As String)
        _CurrentAppdatapath = appdatapath
        _componentPath = CurrentAppDataPath
        _comparedFilesListPath = _componentPath + "\" + _COMPARED_FILES_LIST_NAME

        ' A newly created file gets a placeholder row, which UpdateComparedFilesList drops when it
        ' writes the first real entry. The dataset is not loaded in this branch.
        If IO.File.Exists(_comparedFilesListPath) = False Then
            CreateComparedFilesList(_comparedFilesListPath)
        Else
            LoadComparedFilesList(_comparedFilesListDataSet, _comparedFilesListPath)
        End If
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Do the comparison between the given reference file and the target file
    ''' </summary>
    ''' <param name="referenceFile">Path to the reference file</param>
    ''' <param name="targetFile">Path to the target file</param>
    ''' <param name="productName">Name of the product(CFG/ELA/EVWFL/ARKSP)</param>
    ''' <returns>Returns true if the comparison is succeeded</returns>
    ''' <remarks></remarks>
    Public Function DoComparison(ByVal referenceFile As String, ByVal targetFile As String, ByVal productName As String, ByRef outputFilePath As String, Optional ByVal showResultInGridView As Boolean = False) As Boolean
        Dim isComparisonSuccess As Boolean = False
        Dim reportName As String = Nothing
        Dim strArray As String()
        Try

            ' Reload the history from CurrentAppDataPath so that the reuse check below sees the
            ' current list.
            InitializeSettings(CurrentAppDataPath)

            'Validate the input
            If IsValidInput(referenceFile, targetFile, productName) Then

                'Build the report name
                reportName = System.IO.Path.GetFileNameWithoutExtension(referenceFile)
                ' For the one product code tested here, the report name is cut at the first '[';
                ' for example, 'Sales[2]' becomes 'Sales'. The report name is used only by
                ' GetPrimaryKeysList to find the settings for this report.
                If (productName = "ARKSP") Then
                    strArray = reportName.Split("["c)
                    If (Not (strArray Is Nothing)) Then
                        reportName = strArray(0)
                    End If
                End If

                'Set files to be compared
                If SetFilesToBeCompared(referenceFile, targetFile, productName) Then

                    'Check whether the compared result already available for the given input
                    If IsAlreadyComparedFiles(_outputFilePath) Then
                        'Get The primary keys 
                        isComparisonSuccess = GetPrimaryKeysList(productName, reportName, _outputFilePath)

                        ' A reused result skips processing. GetPrimaryKeysList reloads the keys
                        ' and field names for the report window from the settings and the stored
                        ' file, because the history does not keep them.
                        If isComparisonSuccess Then

                            outputFilePath = _outputFilePath
                            '-- Show the comparison result if the showResultInGridView property is set to true
                            If showResultInGridView Then
                                ' The window is optional. When it is requested, its result
                                ' replaces the comparison result, so a window failure makes the
                                ' call return False even though outputFilePath was already set.
                                isComparisonSuccess = ShowResultWithFilterTabs(_outputFilePath, _referenceFilePath, _targetFilePath, _listOfPrimaryKeys, _listOfReferenceFileFieldNames, _errorLogFilePath)
                            End If

                        End If

                    Else

                        'Process the files based on the report name
                        If GetProcessedFiles(referenceFile, targetFile, productName) Then

                            'Start comparing the processed files
                            isComparisonSuccess = CompareFiles()

                            ' CompareFiles reports success from its history update, so the output
                            ' path is passed out only once the history row has been written. The
                            ' processed copies are deleted afterwards whether or not the
                            ' comparison succeeded.
                            If isComparisonSuccess Then
                                outputFilePath = _outputFilePath

                                '-- Show the comparison result if the showResultInGridView property is set to true
                                If showResultInGridView Then
                                    isComparisonSuccess = ShowResultWithFilterTabs(_outputFilePath, _referenceFilePath, _targetFilePath, _listOfPrimaryKeys, _listOfReferenceFileFieldNames, _errorLogFilePath)
                                End If
                            End If

                            'Delete the processed files after comparison is done
                            DeleteProcessedFiles()

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            ' Most helpers here log their own failures and return False. DeleteProcessedFiles and
            ' the ReportWindow construction have no handler of their own, so their exceptions are
            ' logged here instead.
            isComparisonSuccess = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)

        Finally
            ' The cursor is reset to the arrow on every exit path, whether the comparison
            ' succeeded or failed.
            Cursor.Current = Cursors.Arrow
        End Try

        Return isComparisonSuccess

    End Function


    ''' <summary>
    ''' Follows the same flow as DoComparison, except that InitializeSettings is not called first.
    ''' It therefore works against whatever history and component path the last InitializeSettings
    ''' call left; without such a call the history is never loaded and no earlier result is reused.
    ''' </summary>
    Public Function DoComparison_orginal(ByVal referenceFile As String, ByVal targetFile As String, ByVal productName As String, ByRef outputFilePath As String, Optional ByVal showResultInGridView As Boolean = False) As Boolean
        Dim isComparisonSuccess As Boolean = False
        Dim reportName As String = Nothing
        Dim strArray As String()
        Try

            'Validate the input
            If IsValidInput(referenceFile, targetFile, productName) Then

                'Build the report name
                reportName = System.IO.Path.GetFileNameWithoutExtension(referenceFile)
                If (productName = "ARKSP") Then
                    strArray = reportName.Split("["c)
                    If (Not (strArray Is Nothing)) Then
                        reportName = strArray(0)
                    End If
                End If

                'Set files to be compared
                If SetFilesToBeCompared(referenceFile, targetFile, productName) Then

                    'Check whether the compared result already available for the given input
                    If IsAlreadyComparedFiles(_outputFilePath) Then
                        'Get The primary keys 
                        isComparisonSuccess = GetPrimaryKeysList(productName, reportName, _outputFilePath)

                        If isComparisonSuccess Then

                            outputFilePath = _outputFilePath
                            '-- Show the comparison result if the showResultInGridView property is set to true
                            If showResultInGridView Then
                                isComparisonSuccess = ShowResultWithFilterTabs(_outputFilePath, _referenceFilePath, _targetFilePath, _listOfPrimaryKeys, _listOfReferenceFileFieldNames, _errorLogFilePath)
                            End If

                        End If

                    Else

                        'Process the files based on the report name
                        If GetProcessedFiles(referenceFile, targetFile, productName) Then

                            'Start comparing the processed files
                            isComparisonSuccess = CompareFiles()

                            If isComparisonSuccess Then
                                outputFilePath = _outputFilePath

                                '-- Show the comparison result if the showResultInGridView property is set to true
                                If showResultInGridView Then
                                    isComparisonSuccess = ShowResultWithFilterTabs(_outputFilePath, _referenceFilePath, _targetFilePath, _listOfPrimaryKeys, _listOfReferenceFileFieldNames, _errorLogFilePath)
                                End If
                            End If

                            'Delete the processed files after comparison is done
                            DeleteProcessedFiles()

                        End If

                    End If

                End If

            End If

        Catch ex As Exception
            isComparisonSuccess = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)

        Finally
            Cursor.Current = Cursors.Arrow
        End Try

        Return isComparisonSuccess

    End Function


    ''' <summary>
    ''' Show the comparison result with filter tabs
    ''' </summary>
    ''' <param name="outputFile">Name of the output file</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShowResultWithFilterTabs(ByVal outputFile As String, ByVal referenceFile As String, ByVal targetFile As String, ByVal listOfPrimaryKeys As String(), ByVal listOfReferenceFileFields As List(Of String), ByVal errorLogFile As String) As Boolean
        ' The window is built before the Try, so a failure while constructing it propagates to the
        ' caller instead of being logged here.
        Dim reportWindow As New ReportWindow(outputFile, listOfPrimaryKeys, listOfReferenceFileFields)
        Dim windowText As String
        Dim isResultShown As Boolean = False

        Try
            windowText = Path.GetFileNameWithoutExtension(referenceFile)
            reportWindow.Text = windowText
            reportWindow.WindowState = FormWindowState.Normal
            ' SetInfo decides the return value, but the window is shown either way. Show is
            ' non-modal, so this method returns while the window stays open.
            isResultShown = reportWindow.SetInfo(referenceFile, targetFile, errorLogFile)
            reportWindow.Show()

        Catch ex As Exception
            isResultShown = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)

        Finally
            Cursor.Current = Cursors.Arrow
        End Try

        Return isResultShown
    End Function

    ''' <summary>
    ''' Used when an existing result is reused. It asks a Processor for the key columns of
    ''' productName and reportName from the comparison settings XML. When no field names are held
    ''' yet, it then reads them from the header of sourceFile; in that case the return value ends as
    ''' the result of the header read rather than the key lookup.
    ''' </summary>
    Public Function GetPrimaryKeysList(ByVal productName As String, ByVal reportName As String, ByVal sourceFile As String) As Boolean
        Dim settingsDataset As DataSet = Nothing
        Dim _ComparisonSettingsFilePath As String
        Dim reportSettingsDataset As DataSet = Nothing
        Dim reportProcessor As Processor = Nothing
        Dim isListObtained As Boolean = False

        Try
            If reportName.Length > 0 And IO.File.Exists(sourceFile) Then
                reportProcessor = New Processor(_errorLogFilePath)
                settingsDataset = New DataSet
                ' The Processor locates the settings file under the application data path. Its
                ' ComparisonSettingsFilePath is read only after this check succeeds.
                If reportProcessor.IsSettingsFileExists_Compare(_CurrentAppdatapath) Then
                    _ComparisonSettingsFilePath = reportProcessor.ComparisonSettingsFilePath
                    If _ComparisonSettingsFilePath.Length > 0 Then
                        If IO.File.Exists(_ComparisonSettingsFilePath) Then
                            ' The settings file is loaded into a fresh DataSet and passed whole to
                            ' the Processor, which selects the entry for this product and report.
                            settingsDataset.ReadXml(_ComparisonSettingsFilePath)
                            If Not settingsDataset Is Nothing Then

                                If settingsDataset.Tables.Count > 0 Then
                                    isListObtained = reportProcessor.GetPrimaryKeys(settingsDataset, productName, reportName)
                                    If (isListObtained) Then
                                        _listOfPrimaryKeys = reportProcessor.ListOfPrimaryKeys
                                        ' Field names persist across calls, so names from an
                                        ' earlier comparison stay unless the list is empty.
                                        ' BuildQueryForComparison clears and refills the list on
                                        ' the new-comparison path.
                                        If _listOfReferenceFileFieldNames Is Nothing Then
                                            _listOfReferenceFileFieldNames = New List(Of String)
                                        End If
                                        If _listOfReferenceFileFieldNames.Count = 0 Then
                                            isListObtained = GetAvailableFieldNames(sourceFile, _listOfReferenceFileFieldNames)
                                            If Not _listOfReferenceFileFieldNames Is Nothing Then
                                                If _listOfReferenceFileFieldNames.Count > 0 Then
                                                    ' A result file's header starts with the two tag
                                                    ' columns from the comparison query, and removing
                                                    ' them leaves only report fields. For example, the
                                                    ' header Compared Folder Name, Report Date and Time,
                                                    ' Id, Amount gives Id and Amount; the empty field
                                                    ' after the closing comma was already dropped by
                                                    ' GetAvailableFieldNames.
                                                    If _listOfReferenceFileFieldNames(0) = _FILE_PATH_COLUMN_ALIAS Then
                                                        _listOfReferenceFileFieldNames.RemoveAt(0)
                                                    End If
                                                    If _listOfReferenceFileFieldNames(0) = _FOLDER_DATE_COLUMN_ALIAS Then
                                                        _listOfReferenceFileFieldNames.RemoveAt(0)
                                                    End If
                                                End If
                                            End If


                                        End If
                                    End If

                                End If
                            End If
                        Else
                            'Send the message to the error log
                            WriteToLog("Unable to find the settings file 'ComparisonSettings.xml'.", System.Reflection.MethodBase.GetCurrentMethod.Name)
                        End If
                    End If
                End If
            Else
                'Unable to build the report name. Enter valid product and report name
                'Send the message to the error log
                WriteToLog("Invalid input.", System.Reflection.MethodBase.GetCurrentMethod.Name)

            End If


        Catch ex As Exception
            isListObtained = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)

        Finally
            Cursor.Current = Cursors.Arrow
            ' The Processor and the settings DataSet are disposed on every path. The key list
            ' taken from the Processor was stored in _listOfPrimaryKeys before this point.
            If reportProcessor IsNot Nothing Then
                reportProcessor.Dispose()
            End If
            If settingsDataset IsNot Nothing Then
                settingsDataset.Dispose()
            End If
        End Try


        Return isListObtained
    End Function


    ''' <summary>
    ''' Show the comparison history
    ''' </summary>
    ''' <param name="productName">Name of the product (ELA / EVWFL / CFG / ARKSP)</param>
    ''' <param name="errorLogFilePath">Path to the error log file</param>
    ''' <returns>Returns true if history is successfully shown</returns>
    ''' <remarks></remarks>
    Public Function ShowHistory(ByVal productName As String, ByVal errorLogFilePath As String) As Boolean
        ' Passes the loaded history and productName to HistoryWindow. It depends on a list already
        ' loaded by InitializeSettings or UpdateComparedFilesList, so it reports False on an
        ' instance where neither has run.
        Dim historyWindow As New HistoryWindow(errorLogFilePath)
        Dim isHistoryShown As Boolean = False

        Try
            If _comparedFilesListDataSet IsNot Nothing Then
                ' A loaded history with no tables returns False without a log entry, whereas one
                ' whose table has no rows is logged.
                If _comparedFilesListDataSet.Tables.Count > 0 Then
                    If _comparedFilesListDataSet.Tables(0).Rows.Count > 0 Then
                        isHistoryShown = historyWindow.ShowHistory(_comparedFilesListDataSet, productName)
                        ' The window opens non-modally, and only when HistoryWindow.ShowHistory
                        ' accepts the data.
                        If isHistoryShown Then
                            historyWindow.Show()
                        End If
                    Else
                        isHistoryShown = False
                        'Show the message 
                        WriteToLog("Compared files list is empty.", System.Reflection.MethodBase.GetCurrentMethod.Name)
                    End If
                End If

            Else
                isHistoryShown = False
                'Show the message 
                WriteToLog("Unable to retrieve the comparison history", System.Reflection.MethodBase.GetCurrentMethod.Name)
            End If

        Catch ex As Exception
            isHistoryShown = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            Cursor.Current = Cursors.Arrow
        End Try

        Return isHistoryShown
    End Function

#End Region

#Region "IDisposable Members"

    ''' <summary>
    ''' Runs the managed cleanup in Dispose(Boolean).
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region

#Region "Private Methods"

#Region " Input Validation "

    ''' <summary>
    ''' Check for valid input
    ''' </summary>
    ''' <param name="referenceFilePath">Path to reference file</param>
    ''' <param name="targetFilePath">Path to target file</param>
    ''' <param name="productName">Name of the product(ELA/CFG/EVWFL/ARKSP)</param>
    ''' <returns>Returns true if given input is valid</returns>
    ''' <remarks></remarks>
    Private Function IsValidInput(ByVal referenceFilePath As String, ByVal targetFilePath As String, ByVal productName As String) As Boolean
        ' Starts as valid and clears the flag at each failed check, so every problem is logged in
        ' one pass instead of stopping at the first.
        Dim isInputValid As Boolean = True

        Try

            'Check the product name
            If productName.Length = 0 Then
                isInputValid = False
                'Return error message about invalid product name
                WriteToLog("Product name should not be empty", System.Reflection.MethodBase.GetCurrentMethod.Name)
            End If

            'Check the reference file
            If Not File.Exists(referenceFilePath) Then
                isInputValid = False
                'Return error message about the reference file
                WriteToLog("Specified reference file does not exists.", System.Reflection.MethodBase.GetCurrentMethod.Name)
            End If

            'Check the target file
            If Not File.Exists(targetFilePath) Then
                isInputValid = False
                'Return error message about the target file
                WriteToLog("Specified target file does not exists.", System.Reflection.MethodBase.GetCurrentMethod.Name)
            End If

            'Check the error log file
            If Not File.Exists(_errorLogFilePath) Then
                ' A missing error log is reported in a message box because WriteToLog writes
                ' nothing when the log file does not exist.
                isInputValid = False
                'Return error message about the error log file
                MessageBox.Show("Specified error log file does not exists.", "Invalid input")
            End If


        Catch ex As Exception
            ' A Nothing productName fails at Length and ends here as invalid input.
            isInputValid = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        'Return the status
        Return isInputValid
    End Function

#End Region

#Region " Initialize and Reset "

    ''' <summary>
    ''' Set the files to be compared
    ''' </summary>
    ''' <param name="referenceFile">Path to reference file</param>
    ''' <param name="targetFile">Path to target file</param>
    ''' <returns>Returns true if both reference file and target file are found</returns>
    ''' <remarks></remarks>
    Private Function SetFilesToBeCompared(ByVal referenceFile As String, ByVal targetFile As String, Optional ByVal ProductName As String = Nothing) As Boolean
        ' Captures both paths and their write times for the history lookup and update.
        ' GetFileLastModifiedTime returns the default DateTime for a file it cannot find. The
        ' result is True unless an exception occurs.
        Dim isFilesFound As Boolean = False
        Dim strArray As String()
        Dim strtargetFileArray As String()
        Try
            _referenceFilePath = referenceFile
            _targetFilePath = targetFile

            _refFileLastWriteTime = GetFileLastModifiedTime(referenceFile)
            _targetFileLastWriteTime = GetFileLastModifiedTime(targetFile)

            '-- Parts of reference file path
            _referenceFileName = IO.Path.GetFileName(_referenceFilePath)
            ' For the one product code tested here, the stored names are cut at the first '['; for
            ' example, 'Sales[2].csv' becomes 'Sales'. A name without '[' is unchanged, because
            ' Split then returns the whole string as its single element.
            If (ProductName = "ARKSP") Then
                strArray = Nothing
                strArray = _referenceFileName.Split("["c)
                If (strArray.Length > 0) Then
                    _referenceFileName = Nothing
                    _referenceFileName = strArray(0)
                End If
            End If
            _referenceFileFolderName = IO.Path.GetDirectoryName(_referenceFilePath)

            '-- Parts of target file path
            _targetFileName = IO.Path.GetFileName(_targetFilePath)
            If (ProductName = "ARKSP") Then
                strtargetFileArray = Nothing
                strtargetFileArray = _targetFileName.Split("["c)
                If (strtargetFileArray.Length > 0) Then
                    _targetFileName = Nothing
                    _targetFileName = strtargetFileArray(0)
                End If
            End If

            isFilesFound = True

        Catch ex As Exception
            isFilesFound = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return isFilesFound
    End Function

#End Region

#Region " Processing "


    ''' <summary>
    ''' Process the reference and target reports
    ''' </summary>
    ''' <param name="referenceFile">Path to the reference file</param>
    ''' <param name="targetFile">Path to the target file</param>
    ''' <param name="productName">Name of the product (ELA / ARKSP / CFG / EVWFL)</param>
    ''' <returns>Returns true if both reference and target files are processed</returns>
    ''' <remarks></remarks>
    Private Function GetProcessedFiles(ByVal referenceFile As String, ByVal targetFile As String, ByVal productName As String) As Boolean
        ' Hands both reports to a Processor, which writes the processed copies. The fields for the
        ' processed paths and the key list are passed to ProcessFiles, and nothing else in this
        ' class assigns the processed paths, so the later query steps depend on this call.
        Dim reportProcessor As Processor = Nothing
        Dim isprocessingSuccess As Boolean = False

        Try
            ' Empty arguments skip processing and return False. VB's And evaluates every operand,
            ' so a Nothing argument throws at Length and is caught below.
            If referenceFile.Length <> 0 And targetFile.Length <> 0 And productName.Length <> 0 Then
                reportProcessor = New Processor(_errorLogFilePath)
                isprocessingSuccess = reportProcessor.ProcessFiles(referenceFile, targetFile, productName, CurrentAppDataPath, _processedReferenceFilePath, _processedTargetFilePath, _listOfPrimaryKeys)
            End If

        Catch ex As Exception
            isprocessingSuccess = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            If reportProcessor IsNot Nothing Then
                reportProcessor.Dispose()
            End If
        End Try

        Return isprocessingSuccess
    End Function


    ''' <summary>
    ''' Load the compared files list
    ''' </summary>
    ''' <param name="comparedFilesListDataSet">Dataset reference to compared files list</param>
    ''' <param name="comparedFilesListPath">Path to the compared files list</param>
    ''' <returns>Returns true if the ComparedFilesList.xml file successfully loaded</returns>
    ''' <remarks></remarks>
    Private Function LoadComparedFilesList(ByRef comparedFilesListDataSet As DataSet, ByVal comparedFilesListPath As String) As Boolean
        ' Reloads the history XML into the given dataset, clearing an existing dataset first so
        ' rows are not duplicated across reloads. The parameter is ByRef, so a Nothing reference
        ' is replaced with a new DataSet that the caller keeps.
        Dim filesListLoaded As Boolean = False
        Try
            ' A missing file returns False and leaves the dataset as it was.
            If IO.File.Exists(comparedFilesListPath) Then
                If comparedFilesListDataSet IsNot Nothing Then
                    comparedFilesListDataSet.Clear()
                    comparedFilesListDataSet.ReadXml(comparedFilesListPath)
                Else

                    comparedFilesListDataSet = New DataSet
                    comparedFilesListDataSet.ReadXml(comparedFilesListPath)
                End If

                filesListLoaded = True
            End If

        Catch ex As Exception
            filesListLoaded = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return filesListLoaded
    End Function


    ''' <summary>
    ''' Update the ComparedFilesList.xml file after comparison.
    ''' </summary>
    ''' <returns>Returns true if xml file is successfully updated with current report location</returns>
    ''' <remarks></remarks>
    Private Function UpdateComparedFilesList() As Boolean
        ' Appends one history row for the comparison just written and saves the whole list back to
        ' the XML file, which IsAlreadyComparedFiles reads when deciding whether to reuse a
        ' result.
        Dim isFileUpdated As Boolean = False
        Dim currentResult As DataRow = Nothing
        Dim results As Array() = Nothing
        Dim outputFileModifiedTime As DateTime
        Dim resultsTable As DataTable = Nothing
        Dim referenceFileFolder As String
        Dim targetFileFolder As String
        Dim reportName As String
        Dim splitString As String()

        Dim refrencefilename As String
        Try
            If _outputFilePath.Length > 0 Then
                ' The write time is read after PrepareComparedFile and any null substitution have
                ' finished writing. VerifyFileSettings therefore matches it later only while the
                ' result file stays untouched.
                outputFileModifiedTime = GetFileLastModifiedTime(_outputFilePath)

                ' When InitializeSettings created the file instead of loading it, the list is read
                ' here for the first time.
                If _comparedFilesListDataSet Is Nothing Then
                    _comparedFilesListDataSet = New DataSet
                    _comparedFilesListDataSet.ReadXml(_comparedFilesListPath)
                End If

                If _comparedFilesListDataSet IsNot Nothing Then
                    If _comparedFilesListDataSet.Tables.Count > 0 Then

                        ' The new row goes into a copy of the first table, and the copy then
                        ' replaces the original. The original is removed from the dataset first
                        ' because the copy has the same table name, and the table collection does
                        ' not accept two tables with one name.
                        resultsTable = _comparedFilesListDataSet.Tables(0).Copy
                        resultsTable.Rows.Add()
                        reportName = IO.Path.GetFileName(_referenceFilePath)
                        referenceFileFolder = IO.Path.GetDirectoryName(_referenceFilePath)
                        referenceFileFolder = Mid(referenceFileFolder, InStrRev(referenceFileFolder, "\") + 1)

                        targetFileFolder = IO.Path.GetDirectoryName(_targetFilePath)
                        targetFileFolder = Mid(targetFileFolder, InStrRev(targetFileFolder, "\") + 1)
                        ' A report file name that contains '[' is stored only up to that
                        ' character; for example, 'Sales[2].csv' is stored as 'Sales'. Other names
                        ' keep their extension.
                        If (reportName.Contains("[")) Then
                            refrencefilename = reportName
                            splitString = refrencefilename.Split("["c)
                            If (splitString.Length > 0) Then
                                refrencefilename = Nothing
                                refrencefilename = splitString(0)
                            End If
                            reportName = refrencefilename
                        End If
                        ' Columns are set by position and follow the element order that
                        ' CreateComparedFilesList writes: report name, reference path, reference
                        ' time, target path, target time, result path, result write time. Times
                        ' are stored in their CStr text form, which is the form
                        ' IsAlreadyComparedFiles and VerifyFileSettings compare against.
                        resultsTable.Rows(resultsTable.Rows.Count - 1).Item(0) = reportName
                        resultsTable.Rows(resultsTable.Rows.Count - 1).Item(1) = _referenceFilePath
                        resultsTable.Rows(resultsTable.Rows.Count - 1).GetChildRows(_referenceFilePath, DataRowVersion.Current)

                        resultsTable.Rows(resultsTable.Rows.Count - 1).Item(2) = CStr(_refFileLastWriteTime)
                        resultsTable.Rows(resultsTable.Rows.Count - 1).Item(3) = _targetFilePath
                        resultsTable.Rows(resultsTable.Rows.Count - 1).Item(4) = CStr(_targetFileLastWriteTime)
                        resultsTable.Rows(resultsTable.Rows.Count - 1).Item(5) = _outputFilePath
                        resultsTable.Rows(resultsTable.Rows.Count - 1).Item(6) = CStr(outputFileModifiedTime)

                        _comparedFilesListDataSet.Tables.RemoveAt(0)
                        ' CreateComparedFilesList writes its placeholder row before any reference
                        ' time has been captured. That row is dropped here when its reference date
                        ' reads as this midnight text; only the first row is checked.
                        If CStr(resultsTable.Rows(0).Item("Reference_Report_Date")) = "12:00:00 AM" Then
                            resultsTable.Rows.RemoveAt(0)
                        End If
                        _comparedFilesListDataSet.Tables.Add(resultsTable)
                        ' Each write replaces the file with the full history.
                        _comparedFilesListDataSet.WriteXml(_comparedFilesListPath)
                        isFileUpdated = True
                    End If

                End If
            End If


        Catch ex As Exception
            isFileUpdated = False
            isFileUpdated = True
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            If currentResult IsNot Nothing Then
                currentResult = Nothing
            End If
            If results IsNot Nothing Then
                results = Nothing
            End If
            If resultsTable IsNot Nothing Then
                resultsTable.Dispose()
            End If
        End Try


        Return isFileUpdated
    End Function


    ''' <summary>
    ''' Create the comparison file list
    ''' </summary>
    ''' <param name="comparedFilePath">Path to comparison file list</param>
    ''' <returns>Returns true if comparison file list successfully created</returns>
    ''' <remarks></remarks>
    Private Function CreateComparedFilesList(ByVal comparedFilePath As String) As Boolean
        ' Writes a new history file with a ComparedFilesList root and one List entry, from which
        ' DataSet.ReadXml later infers a List table with these seven columns in this order. The
        ' writer opens _comparedFilesListPath, which is also the value callers pass as the
        ' argument.
        Dim isFileCreated As Boolean = False
        Dim writer As XmlWriter
        Dim settings As XmlWriterSettings
        Try
            settings = New XmlWriterSettings()
            settings.Indent = True
            settings.IndentChars = ("    ")

            If comparedFilePath.Length > 0 Then
                writer = XmlWriter.Create(_comparedFilesListPath, settings)
                Using (writer)
                    writer.WriteStartElement("ComparedFilesList")
                    writer.WriteStartElement("List")
                    ' This runs from InitializeSettings before SetFilesToBeCompared, so these
                    ' values come from fields that may not be set yet. The resulting placeholder
                    ' row is the one UpdateComparedFilesList removes.
                    writer.WriteElementString("Report_Name", System.IO.Path.GetFileNameWithoutExtension(_referenceFilePath))
                    writer.WriteElementString("Reference_Folder", _referenceFilePath)
                    writer.WriteElementString("Reference_Report_Date", CStr(_refFileLastWriteTime))
                    writer.WriteElementString("Compared_Folder", _targetFilePath)
                    writer.WriteElementString("Compared_Report_Date", CStr(_targetFileLastWriteTime))
                    writer.WriteElementString("Compared_Results", _outputFilePath)
                    writer.WriteElementString("Compared_Results_Generated_On", "")
                    writer.WriteEndElement()
                    writer.WriteEndElement()
                    writer.Flush()
                    isFileCreated = True
                End Using
            End If

        Catch ex As Exception
            isFileCreated = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return isFileCreated
    End Function

#End Region

#Region "Compare "


    ''' <summary>
    ''' Runs the comparison query and writes the result file, replaces empty key values when the
    ''' file has data rows, then records the result in the history. The value returned is that of
    ''' the history update; the null-substitution result is not kept.
    ''' </summary>
    Private Function CompareFiles() As Boolean
        Dim isFileCompared As Boolean = False

        Try
            If PrepareComparedFile() Then
                ' HasData is False for a file that holds only the header and the 'No data is
                ' available' line WriteToCsv adds for an empty result, so substitution is skipped
                ' in that case.
                If HasData(_outputFilePath) Then
                    isFileCompared = ProcessComparedFileForNullValueSubstitution()
                End If

                isFileCompared = UpdateComparedFilesList()

            End If

        Catch ex As Exception
            isFileCompared = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return isFileCompared
    End Function


    ''' <summary>
    ''' Check for the availability of comparison with given input
    ''' </summary>
    ''' <param name="outputFilePath">Path to the compared result file(report name)</param>
    ''' <returns>Returns true if results available for the input</returns>
    ''' <remarks></remarks>
    Private Function IsAlreadyComparedFiles(ByRef outputFilePath As String) As Boolean
        ' Looks for a history row with the same reference and target paths and the same write-time
        ' text for both. A match counts only if its result file still exists with the recorded
        ' write time. Every row is checked, so when several rows match, the last one decides both
        ' the returned flag and outputFilePath.
        Dim inputRows As DataRow() = Nothing
        Dim OutputFileModifiedTime As String
        Dim isResultAvailable As Boolean = False
        Dim currRow As DataRow = Nothing

        Try

            If _comparedFilesListDataSet IsNot Nothing Then
                If _comparedFilesListDataSet.Tables.Count > 0 Then
                    inputRows = _comparedFilesListDataSet.Tables(0).Select()
                End If

                If inputRows IsNot Nothing Then
                    If inputRows.Length > 0 Then
                        For Each currRow In inputRows
                            If Not currRow Is Nothing Then
                                ' Write times are compared as their CStr text, so two times that
                                ' format the same count as equal.
                                If currRow("Reference_Folder") = _referenceFilePath And _
                                currRow("Reference_Report_Date") = CStr(_refFileLastWriteTime) And _
                                currRow("Compared_Folder") = _targetFilePath And _
                                currRow("Compared_Report_Date") = CStr(_targetFileLastWriteTime) Then
                                    ' outputFilePath is ByRef, and DoComparison passes
                                    ' _outputFilePath, so the field takes the stored path on any
                                    ' match, including one that then fails VerifyFileSettings.
                                    outputFilePath = currRow("Compared_Results")
                                    OutputFileModifiedTime = currRow("Compared_Results_Generated_ON")
                                    isResultAvailable = VerifyFileSettings(outputFilePath, OutputFileModifiedTime)

                                End If
                            End If
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            isResultAvailable = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            If Not inputRows Is Nothing Then
                inputRows = Nothing
            End If
            If Not currRow Is Nothing Then
                currRow = Nothing
            End If
        End Try

        Return isResultAvailable
    End Function


    ''' <summary>
    ''' Check whether the output file is unchanged since the earlier comparison
    ''' </summary>
    ''' <param name="outputFilePath">Path to output file</param>
    ''' <param name="outputFileModifiedTime">Date when output file is last modified</param>
    ''' <returns>Returns true when the output file is unchanged since the earlier comparison</returns>
    ''' <remarks></remarks>
    Private Function VerifyFileSettings(ByVal outputFilePath As String, ByVal outputFileModifiedTime As String) As Boolean
        ' Editing or replacing the result file after it was recorded makes this return False,
        ' which makes DoComparison run the comparison again.
        Dim isSame As Boolean = False

        Try
            'Verify whether the output file date and time are same as earlier
            If File.Exists(outputFilePath) Then
                If outputFileModifiedTime = CStr(GetFileLastModifiedTime(outputFilePath)) Then
                    isSame = True
                End If
            End If

        Catch ex As Exception
            isSame = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return isSame
    End Function


    ''' <summary>
    ''' Returns the last modified date of the given file
    ''' </summary>
    ''' <param name="filePath">Path to the file in which last modified date needs to be found</param>
    ''' <returns>Returns the modified date and time</returns>
    ''' <remarks></remarks>
    Private Function GetFileLastModifiedTime(ByVal filePath As String) As DateTime
        ' Returns the file's local last-write time, or the default DateTime when the file is
        ' missing or the read fails, so callers see the same value in both cases. Refresh runs
        ' after the time was read and does not change the returned value.
        Dim fiComparedFileInfo As FileInfo = Nothing
        Dim comparedFileDate As String = Nothing
        Dim fileModifiedDate As DateTime
        Try
            If File.Exists(filePath) Then
                fiComparedFileInfo = New FileInfo(filePath)
                fileModifiedDate = fiComparedFileInfo.LastWriteTime
                fiComparedFileInfo.Refresh()
            End If

        Catch ex As Exception
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            If fiComparedFileInfo IsNot Nothing Then
                fiComparedFileInfo = Nothing
            End If
        End Try

        Return fileModifiedDate
    End Function


    ''' <summary>
    ''' Determine whether report file has data
    ''' </summary>
    ''' <param name="filePath">Path to the file which needs to be checked for data</param>
    ''' <returns>Returns true when file has data. Returns false if file is empty</returns>
    ''' <remarks>"No data is available" is the empty file message</remarks>
    Private Function HasData(ByVal filePath As String) As Boolean
        ' Reads the result CSV through the Jet text driver, where the folder is the data source,
        ' the file name is the table and the first line supplies the column names. The file has
        ' data when the first cell of its first row is not the marker that WriteToCsv writes for
        ' an empty result.
        Dim adOleDb As OleDbDataAdapter = Nothing
        Dim resultDS As DataSet = Nothing
        Dim strConnString As String = Nothing
        Dim fileHasData As Boolean = False
        Dim folderPath As String
        Dim reportName As String

        Try


            If File.Exists(filePath) Then
                folderPath = Path.GetDirectoryName(filePath)
                reportName = Path.GetFileName(filePath)

                If folderPath.Length > 0 And reportName.Length > 0 Then
                    strConnString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & folderPath & "\;Extended Properties='text;HDR=Yes'"

                    'Create the data adapter
                    adOleDb = New OleDbDataAdapter("SELECT * FROM [" & reportName & "]", strConnString)
                    If Not adOleDb Is Nothing Then
                        'Fill the data in dataset
                        resultDS = New DataSet
                        adOleDb.Fill(resultDS)
                        If Not resultDS Is Nothing Then
                            If resultDS.Tables.Count > 0 Then
                                If resultDS.Tables(0).Rows.Count > 0 Then
                                    If resultDS.Tables(0).Rows(0).Item(0) <> "No data is available" Then
                                        fileHasData = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                'Send the message to the error log
                fileHasData = False
                WriteToLog("Unable to find the output file.", System.Reflection.MethodBase.GetCurrentMethod.Name)
            End If

        Catch ex As Exception
            fileHasData = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)

        Finally
            If Not adOleDb Is Nothing Then
                adOleDb.Dispose()
            End If
            If Not resultDS Is Nothing Then
                resultDS.Dispose()
            End If
        End Try

        Return fileHasData
    End Function


    ''' <summary>
    ''' Runs the comparison query over the two processed copies and writes its rows to a new result
    ''' CSV. Both copies are read through one connection whose data source is the reference copy's
    ''' folder, so the target copy's table name resolves only if that copy sits in the same folder.
    ''' </summary>
    Private Function PrepareComparedFile() As Boolean
        Dim resultQuery As String = Nothing
        Dim strConnString As String = Nothing
        Dim adOleDB As OleDbDataAdapter = Nothing
        Dim folderPath As String
        Dim isFilePrepared As Boolean = False
        Try
            If File.Exists(_processedReferenceFilePath) And File.Exists(_processedTargetFilePath) Then
                'Prepare the query for comparison
                resultQuery = BuildQueryForComparison()
                If resultQuery.Length > 0 Then
                    folderPath = Path.GetDirectoryName(_processedReferenceFilePath)
                    strConnString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & folderPath & "\;Extended Properties='text;HDR=Yes'"

                    'Create the data adapter
                    adOleDB = New OleDbDataAdapter(resultQuery, strConnString)
                    If Not adOleDB Is Nothing Then
                        ' The dataset is replaced before each fill so that rows from an earlier
                        ' comparison do not mix into this one.
                        If _resultDataSet IsNot Nothing Then
                            _resultDataSet.Dispose()
                            _resultDataSet = New DataSet
                        Else
                            'Create the dataset
                            _resultDataSet = New DataSet
                        End If

                        'Fill the dataset
                        adOleDB.Fill(_resultDataSet, "ComparedData")
                        ' When any primary key is missing from the query's columns, which are the
                        ' two tag columns plus the reference field names, no file is written and
                        ' False is returned.
                        If _resultDataSet IsNot Nothing Then

                            'Verfiy whether the dataset has primary key fields
                            If HasPrimaryKeyFields(_resultDataSet) Then
                                'Prepare the output file file path
                                _outputFilePath = PrepareOutputFilePath()

                                'Write to CSV file
                                isFilePrepared = WriteToCsv(_outputFilePath, _resultDataSet)

                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            'Send msg to error log
            isFilePrepared = False
            ' Any failure, including a Jet error in the generated query, is logged with this
            ' generic message rather than the exception text.
            WriteToLog("Unable to compare the specified reports. Verify the input data.", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            If Not adOleDB Is Nothing Then
                adOleDB.Dispose()
            End If
        End Try

        Return isFilePrepared
    End Function

    ''' <summary>
    ''' Build the query for comparison
    ''' </summary>
    ''' <returns>Returns the comparison query (select query)</returns>
    ''' <remarks></remarks>
    Private Function BuildQueryForComparison() As String
        ' Builds a Jet SQL query that stacks every reference row and every target row with UNION
        ' ALL, tags each row with its folder and file write time, groups on all reference fields,
        ' and keeps the groups that contain exactly one row. For example, reference rows A and B
        ' with target rows B and C give groups A(1), B(2) and C(1), so A is output tagged with the
        ' reference folder and C with the target folder. A row repeated within one file forms a
        ' larger group and drops out as well.
        Dim comparisonQuery As String = Nothing
        Dim fieldName As String
        Dim reportFileName As String
        Dim targetFileName As String
        Dim reference_FolderName As String = "Reference - "
        Dim target_FolderName As String = "Target - "
        Try
            Dim refreportFilename As String = reference_FolderName & Path.GetFileName(_referenceFilePath)
            Dim tgtreportFilename As String = target_FolderName & Path.GetFileName(_targetFilePath)
            Dim refFolderName As String = Path.GetDirectoryName(_referenceFilePath)
            Dim tgtFolderName As String = Path.GetDirectoryName(_targetFilePath)
            ' The write times come from the original files, not the processed copies, and are
            ' embedded as quoted text literals. Single quotes in folder names are doubled so that
            ' a folder name containing an apostrophe stays inside its literal.
            Dim refFileModifiedTime As String = CStr(File.GetLastWriteTime(_referenceFilePath))
            Dim tgtFileModifiedTime As String = CStr(File.GetLastWriteTime(_targetFilePath))

            ' The field list is cleared and read again from the processed reference copy's header,
            ' so the compared columns follow that file. The target copy is queried with the same
            ' column names. GetAvailableFieldNames creates the list if it is Nothing.
            If Not _listOfReferenceFileFieldNames Is Nothing Then
                _listOfReferenceFileFieldNames.Clear()
            End If
            If _processedReferenceFilePath.Length <> 0 Then
                GetAvailableFieldNames(_processedReferenceFilePath, _listOfReferenceFileFieldNames)
            End If
            If _listOfReferenceFileFieldNames.Count > 0 Then
                reportFileName = Path.GetFileName(_processedReferenceFilePath)
                targetFileName = Path.GetFileName(_processedTargetFilePath)



                ' Because HAVING Count(*)=1 leaves one row per group, MIN over the tag columns
                ' returns that row's own folder and time.
                comparisonQuery = "SELECT MIN([Compared Folder Name]) AS [Compared Folder Name],MIN([Report Date and Time]) AS [Report Date and Time]"

                For Each fieldName In _listOfReferenceFileFieldNames
                    comparisonQuery += ",[" & fieldName.ToString() & "]"
                Next
                comparisonQuery += " FROM ( SELECT '" & Replace(refFolderName, "'", "''") & "' AS [Compared Folder Name],'" & refFileModifiedTime & "' AS [Report Date and Time]"
                For Each fieldName In _listOfReferenceFileFieldNames
                    comparisonQuery += ",REF.[" & fieldName.ToString() & "]"
                Next
                comparisonQuery += " FROM  [" & reportFileName.ToString & "] AS REF UNION ALL SELECT '" & Replace(tgtFolderName, "'", "''") & "' AS [Compared Folder Name],'" & tgtFileModifiedTime & "' AS [Report Date and Time]"
                For Each fieldName In _listOfReferenceFileFieldNames
                    comparisonQuery += ",TGT.[" & fieldName.ToString() & "]"
                Next

                comparisonQuery += " FROM [" & targetFileName.ToString & "] AS TGT) GROUP BY "
                For Each fieldName In _listOfReferenceFileFieldNames
                    comparisonQuery += "[" & fieldName.ToString() & "],"
                Next
                ' The GROUP BY loop leaves a trailing comma, which Mid drops before HAVING is
                ' appended. With the fields Id and Amount, the query ends in GROUP BY
                ' [Id],[Amount] HAVING Count(*)=1.
                comparisonQuery = Mid(comparisonQuery, 1, Len(comparisonQuery) - 1)
                comparisonQuery += " HAVING Count(*)=1"
            End If

        Catch ex As Exception
            comparisonQuery = ""
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return comparisonQuery
    End Function


    ''' <summary>
    ''' Prepares the output file path
    ''' </summary>
    ''' <returns>Output file path as string</returns>
    ''' <remarks>File name is built like (4-Sep-2009 7'9'30).csv</remarks>
    Private Function PrepareOutputFilePath() As String
        ' Creates the Results folder under the component path when it is missing and names the
        ' result file from the current local date and time. Windows file names cannot contain
        ' colons, so the time parts are joined with apostrophes and are not zero-padded. Two
        ' comparisons in the same second get the same name here, and WriteToCsv then adds a
        ' counter.
        Dim outputFilePath As String = Nothing
        Dim outputDirectory As DirectoryInfo = Nothing
        Dim reportName As String = Nothing
        Dim outputReportDate As String = Nothing
        Dim reportDate As String = Nothing
        Dim reportTime As String = Nothing
        Dim reportDateTime As String = Nothing
        Try
            'Create the output folder only if it does not exist
            If Not Directory.Exists(_componentPath + "\" + _OUTPUT_FILE_FOLDER_NAME) Then
                outputDirectory = Directory.CreateDirectory(_componentPath + "\" + _OUTPUT_FILE_FOLDER_NAME)
            End If


            If _referenceFilePath.Length > 0 Then
                reportName = IO.Path.GetFileNameWithoutExtension(_referenceFilePath)
            End If


            'Build the output file name(date + time)
            reportDate = Now.Day & "-" & MonthName(Now.Month, True) & "-" & Now.Year
            reportTime = Now.Hour & "'" & Now.Minute & "'" & Now.Second
            reportDateTime = reportDate & " " & reportTime
            reportName = Replace(reportName, " ", "")
            outputFilePath = _componentPath + "\" + _OUTPUT_FILE_FOLDER_NAME + "\" + "(" & reportDateTime & ")" & ".csv"

        Catch ex As Exception
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            If outputDirectory IsNot Nothing Then
                outputDirectory = Nothing
            End If
        End Try

        Return outputFilePath
    End Function


    ''' <summary>
    ''' Load the data set with output file content
    ''' </summary>
    ''' <returns>Returns true if output file content is loaded to the dataset successfully</returns>
    ''' <remarks></remarks>
    Private Function LoadDatasetWithOutputFile() As Boolean
        Dim adOleDb As OleDbDataAdapter = Nothing
        Dim strQuery As String
        Dim folderPath As String
        Dim fileName As String
        Dim strConString As String
        Dim isFileLoaded As Boolean = False
        Try

            If _outputFilePath.Length > 0 Then
                fileName = Path.GetFileName(_outputFilePath)
                folderPath = Path.GetDirectoryName(_outputFilePath)

                strQuery = "SELECT * FROM [" & fileName.ToString() & "]"
                strConString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & folderPath & "\;Extended Properties='text;HDR=Yes'"

                adOleDb = New OleDbDataAdapter(strQuery, strConString)
                If Not adOleDb Is Nothing Then
                    If _resultDataSet IsNot Nothing Then
                        _resultDataSet.Dispose()
                        _resultDataSet = New DataSet
                    Else
                        _resultDataSet = New DataSet
                    End If

                    adOleDb.Fill(_resultDataSet, "ComparedData")
                    isFileLoaded = True
                End If
            End If

        Catch ex As Exception
            isFileLoaded = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            If Not adOleDb Is Nothing Then
                adOleDb = Nothing
            End If
        End Try

        Return isFileLoaded
    End Function
#End Region

#Region "Primary Keys Substitution Related Code - Replace Empty PK values with hypen"

    ''' <summary>
    ''' Substitute the empty primary key values of the compared file
    ''' </summary>
    ''' <returns>Returns true when the substitution is done or the file has no data to be substituted</returns>
    ''' <remarks></remarks>
    Private Function ProcessComparedFileForNullValueSubstitution() As Boolean
        ' Replaces empty values in the result file's key columns with a hyphen, one key at a time.
        ' Keys are first narrowed to those whose column has at least one null. Each DoSubstitution
        ' call then reads the current result file and writes a new one, so later keys see the
        ' earlier replacements. The result is True once the loop ends without an exception,
        ' whatever each substitution reported.
        Dim isNullSubstitutionSuccess As Boolean = False
        Dim pKey As String = Nothing
        Dim refDatatable As DataTable = Nothing
        Dim refGridAdapter As OleDbDataAdapter = Nothing
        Dim columns As DataColumnCollection = Nothing
        Dim premaryKeysForSubstitution As List(Of String) = Nothing
        Try
            'Check whether the results file is exists
            If IO.File.Exists(_outputFilePath) Then
                'Check whether the list of primary keys is loaded
                If _listOfPrimaryKeys IsNot Nothing Then
                    'Check the count of primary keys
                    If _listOfPrimaryKeys.Length > 0 Then
                        If GetPrimaryKeysForSubstitution(premaryKeysForSubstitution) Then
                            If premaryKeysForSubstitution IsNot Nothing Then
                                If premaryKeysForSubstitution.Count > 0 Then

                                    'Start the null substitution
                                    For Each pKey In premaryKeysForSubstitution
                                        If Not pKey Is Nothing Then
                                            isNullSubstitutionSuccess = DoSubstitution(pKey)
                                        End If

                                    Next
                                End If
                            End If

                        End If

                    End If
                End If
            End If
            isNullSubstitutionSuccess = True

        Catch ex As Exception
            isNullSubstitutionSuccess = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return isNullSubstitutionSuccess
    End Function

    ''' <summary>
    ''' Get the list of primary keys to be substituted
    ''' </summary>
    ''' <param name="substitutionKeys">List of primary keys to be substituted</param>
    ''' <returns>Returns true if substitution list successfully refined</returns>
    ''' <remarks></remarks>
    Private Function GetPrimaryKeysForSubstitution(ByRef substitutionKeys As List(Of String)) As Boolean
        ' Builds a fresh list of keys whose column has at least one null in the result file. For a
        ' key whose column the file lacks, the Jet query fails, ExecuteFilterQuery reports no
        ' data, and the key is left out.
        Dim isListRefined As Boolean = False
        Dim i As Integer
        Dim pKey As String = Nothing
        Dim filterQuery As String

        Try
            'Collect the primary key list for which substitution is needed
            substitutionKeys = New List(Of String)
            For i = 0 To _listOfPrimaryKeys.Length - 1
                pKey = _listOfPrimaryKeys(i)

                If Not pKey Is Nothing Then
                    filterQuery = BuildFilterQuery(pKey)
                    If filterQuery.Length > 0 Then
                        If ExecuteFilterQuery(filterQuery) Then
                            substitutionKeys.Add(pKey)
                        End If
                        pKey = ""
                    End If

                End If

            Next
            isListRefined = True
        Catch ex As Exception
            isListRefined = False
            substitutionKeys.Clear()
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return isListRefined
    End Function


    ''' <summary>
    ''' Build the query for filtering primary keys
    ''' </summary>
    ''' <param name="primaryKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BuildFilterQuery(ByVal primaryKey As String) As String
        ' The table name is the result file's name, which the connection in ExecuteFilterQuery
        ' resolves against the file's folder. For key Id and the file (x).csv, the query is SELECT
        ' * FROM [(x).csv] WHERE [Id] is null.
        Dim filterQuery As String
        Dim resultFileName As String
        Try
            resultFileName = Path.GetFileName(_outputFilePath)
            filterQuery = "SELECT * FROM [" & resultFileName & "] WHERE [" & primaryKey & "] is null"
        Catch ex As Exception
            filterQuery = ""
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return filterQuery
    End Function

    ''' <summary>
    ''' Returns True when the query returns at least one row. A query or connection failure is
    ''' logged with a generic message and counts as no rows.
    ''' </summary>
    Private Function ExecuteFilterQuery(ByVal filterQuery As String) As Boolean
        Dim strConnString As String
        Dim adOleDb As OleDbDataAdapter = Nothing
        Dim resultData As DataTable = Nothing
        Dim isDataAvailable As Boolean = False
        Dim folderPath As String
        Try
            folderPath = Path.GetDirectoryName(_outputFilePath)
            strConnString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & folderPath & "\;Extended Properties='text;HDR=Yes'"

            ' An empty folder path leaves resultData as Nothing, and the result is False.
            If folderPath.Length > 0 Then
                adOleDb = New OleDbDataAdapter(filterQuery, strConnString)
                resultData = New DataTable
                adOleDb.Fill(resultData)
            End If

            If Not resultData Is Nothing Then
                If resultData.Rows.Count > 0 Then

                    isDataAvailable = True
                End If
            End If

        Catch ex As Exception
            isDataAvailable = False
            WriteToLog("Unable to compare the specified reports. verify the input data.", System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            If Not resultData Is Nothing Then
                resultData.Dispose()
            End If
            If Not adOleDb Is Nothing Then
                adOleDb.Dispose()
            End If
        End Try

        Return isDataAvailable
    End Function

    ''' <summary>
    ''' Loads every row of the current result file, writes '-' into each null cell of the key
    ''' column, and writes the table back through WriteComparedFile. A file with no rows is left
    ''' alone and returns False. When the table lacks the key column, the unchanged rows are still
    ''' written again.
    ''' </summary>
    Private Function DoSubstitution(ByVal primaryKey As String) As Boolean
        Dim strFilePath As String
        Dim resultFileName As String
        Dim strConnString As String
        Dim adOleDB As OleDbDataAdapter = Nothing
        Dim resultTable As DataTable = Nothing
        Dim strQuery As String
        Dim hasData As Boolean = False
        Dim datasetForWriting As DataSet = Nothing
        Try

            'GET THE FILTERED DATA
            strFilePath = Path.GetDirectoryName(_outputFilePath)
            resultFileName = Path.GetFileName(_outputFilePath)

            strConnString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strFilePath & "\;Extended Properties='text;HDR=Yes'"

            'build the select query against the result file
            strQuery = "SELECT * FROM [" & resultFileName & "]"

            adOleDB = New OleDbDataAdapter(strQuery, strConnString)
            resultTable = New DataTable
            adOleDB.Fill(resultTable)

            'Apply the query
            If Not resultTable Is Nothing Then
                If resultTable.Rows.Count > 0 Then
                    'check whether table has a column with currently proccessing PKey name
                    If resultTable.Columns.Contains(primaryKey) Then
                        'Replace the null with hypen
                        For i As Long = 0 To resultTable.Rows.Count - 1
                            If IsDBNull(resultTable.Rows(CInt(i)).Item(primaryKey)) Then
                                resultTable.Rows(CInt(i)).Item(primaryKey) = "-"
                            End If
                        Next
                    End If

                    'Write to csv
                    hasData = WriteComparedFile(resultTable)

                End If
            End If

        Catch ex As Exception
            hasData = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            If Not resultTable Is Nothing Then
                resultTable.Dispose()
            End If
            If Not adOleDB Is Nothing Then
                adOleDB.Dispose()
            End If
        End Try

        Return hasData
    End Function


    ''' <summary>
    ''' Wraps the table in a new DataSet because WriteToCsv takes a DataSet; a table fresh from Fill
    ''' belongs to no other DataSet yet. When the table has more columns than the field count plus
    ''' three, the column at index field count plus three is removed; with five fields, a
    ''' nine-column table loses its ninth column.
    ''' </summary>
    Private Function WriteComparedFile(ByVal resultTable As DataTable) As Boolean
        Dim isDataWritten As Boolean = False
        Dim resultDataset As DataSet
        Try


            resultDataset = New DataSet
            resultDataset.Tables.Add(resultTable)

            ' The result file already exists, so WriteToCsv writes to the next free numbered name
            ' and moves _outputFilePath there. For example, (x).csv becomes (x)(1).CSV, and a
            ' second key then produces (x)(1)(1).CSV.
            If resultDataset IsNot Nothing Then

                If resultDataset.Tables.Count > 0 Then
                    If resultDataset.Tables(0).Columns.Count > _listOfReferenceFileFieldNames.Count + 3 Then
                        resultDataset.Tables(0).Columns.RemoveAt(_listOfReferenceFileFieldNames.Count + 3)
                    End If
                End If

                'Write to csv
                isDataWritten = WriteToCsv(_outputFilePath, resultDataset)

            End If

        Catch ex As Exception
            isDataWritten = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)

        End Try

        Return isDataWritten
    End Function


#End Region

#Region "WriteAndReadOutputFile"
    ''' <summary>
    ''' Returns True only when every non-Nothing key is a column of the first table, stopping at the
    ''' first missing key. A list with no non-Nothing entries leaves the flag False, and a Nothing
    ''' list throws and is caught, so both cases are logged as failures.
    ''' </summary>
    Private Function HasPrimaryKeyFields(ByVal resultDataset As DataSet) As Boolean
        Dim pKey As String
        Dim isContained As Boolean = False
        Dim i As Integer
        Try

            If resultDataset IsNot Nothing Then
                If resultDataset.Tables.Count > 0 Then
                    If resultDataset.Tables(0).Columns.Count > 0 Then

                        For i = 0 To _listOfPrimaryKeys.Length - 1
                            pKey = _listOfPrimaryKeys(i)
                            If Not pKey Is Nothing Then
                                isContained = resultDataset.Tables(0).Columns.Contains(pKey)
                                If Not isContained Then Exit For
                            End If
                        Next
                    End If
                End If
            End If

            If Not isContained Then
                WriteToLog("Unable to compare the specified reports. Verify the input data.", System.Reflection.MethodBase.GetCurrentMethod.Name)
            End If


        Catch ex As Exception
            'Write the error to error log
            isContained = False
            WriteToLog("Unable to compare the specified reports. Verify the input data.", System.Reflection.MethodBase.GetCurrentMethod.Name)
        End Try

        Return isContained
    End Function

#End Region

#Region "Write To Log"

    ''' <summary>
    ''' Writes the error to error log file
    ''' </summary>
    ''' <param name="errorMessage">Error message to be written</param>
    ''' <param name="methodName">Name of the method where error occur</param>
    ''' <remarks></remarks>
    Private Sub WriteToLog(ByVal errorMessage As String, ByVal methodName As String)
        ' Appends a blank line, then one entry holding the current time, the class tag, the method
        ' name and the quoted message, then a line break. Nothing is written when the log file
        ' does not exist, and the empty Catch stops a logging failure from reaching the caller.
        Dim errorBuilder As String
        Dim errorTime As DateTime
        Dim errorLog As StreamWriter = Nothing
        Try
            If File.Exists(_errorLogFilePath) Then
                errorLog = File.AppendText(_errorLogFilePath)
                errorLog.WriteLine()
                errorBuilder = CStr(Now) & "  (Pelvera.ReportAnalyzer.Manager)" & methodName & "  " & DblQuotes(errorMessage)
                errorLog.Write(errorBuilder)
                errorLog.WriteLine()
            End If

        Catch

        Finally
            If errorLog IsNot Nothing Then
                errorLog.Dispose()
            End If
        End Try
    End Sub

#End Region

#Region "Write to CSV"
    ''' <summary>
    ''' Writes the first table of resultDataset as quoted CSV: a header line of column names, then
    ''' one line per row. Every value is wrapped in double quotes and followed by a comma, so each
    ''' line ends with a comma. An existing file is not overwritten; the first free name with a
    ''' counter is used, and _outputFilePath is moved to it.
    ''' </summary>
    Private Function WriteToCsv(ByVal fileName As String, ByVal resultDataset As DataSet) As Boolean
        Dim val As String = ""
        Dim fileWriter As StreamWriter = Nothing
        Dim index As Integer
        Dim rowIndex As Integer
        Dim columnsCount As Integer
        Dim rowsCount As Integer
        Dim column As DataColumn
        Dim resultTable As DataTable
        Dim resultRow As DataRow
        Dim isDataWritten As Boolean = False
        Dim counter As Long
        Dim filename1 As String
        Dim filenamePath As String
        Dim refDate As Date
        Dim generationStep As Integer
        Try

            ' check the existance of file
            If File.Exists(fileName) Then
                counter = 0
                filename1 = String.Empty
                filenamePath = String.Empty
                While counter >= 0
                    counter += 1
                    filenamePath = System.IO.Path.GetDirectoryName(fileName)
                    ' Example: when (x).csv exists, (x)(1).CSV is tried, then (x)(2).CSV, and so
                    ' on until a name is free. The counter only grows, so the loop ends at the
                    ' first unused name.
                    filename1 = System.IO.Path.Combine(filenamePath, System.IO.Path.GetFileNameWithoutExtension(fileName) & "(" & counter & ")" & ".CSV")
                    If (Not File.Exists(filename1)) Then
                        fileName = filename1
                        _outputFilePath = fileName
                        Exit While
                    End If
                End While
            End If

            generationStep = 1
            'Input/Output sequence started
            fileWriter = File.CreateText(fileName)
            'Calculate the number of columns and rows inside the dataset.
            columnsCount = resultDataset.Tables(0).Columns.Count
            rowsCount = resultDataset.Tables(0).Rows.Count

            With fileWriter
                ' The index counts columns across every table, but capping it at the first table's
                ' column count writes only that many header names.
                For Each resultTable In resultDataset.Tables
                    For Each column In resultTable.Columns
                        index = index + 1

                        'Write the filed names in the first line of csv file.
                        If index <= columnsCount Then
                            .Write(DblQuotes(column.ToString()) & ",")
                        End If

                    Next

                Next

                'First line only happen once.
                index = 0

                .WriteLine("")
                generationStep = 6
                'Looping for the data values as the rows.
                For Each resultRow In resultDataset.Tables(0).Rows

                    For Each column In resultDataset.Tables(0).Columns

                        'Counting for the loop.
                        index = index + 1
                        'Check whether the databound is empty or not
                        If IsDBNull(resultRow.Item(column.ToString())) Then

                            'If yes insert the blank data.
                            val = ""
                            ' A null cell becomes an empty quoted field, so each line keeps the
                            ' same number of fields.
                            .Write(DblQuotes(val) & ",")

                        Else
                            val = resultRow.Item(column.ToString()).ToString()
                            ' Format the report date and time
                            If column.ToString() = _FOLDER_DATE_COLUMN_ALIAS Then
                                ' The report time column is rewritten in a long form that holds
                                ' the weekday name, abbreviated month, day, year, 24-hour time and
                                ' AM/PM designator. This reads and writes index 1, where the
                                ' comparison query places that column, and the formatted text also
                                ' replaces the cell value in the table.
                                refDate = resultRow.Item(1)
                                resultRow.Item(1) = Format(refDate, "dddd, MMM d yyyy HH:mm:ss tt")
                                val = resultRow.Item(1)
                            End If
                            If index <= columnsCount Then
                                .Write(DblQuotes(val) & ",")
                            End If
                        End If
                    Next
                    rowIndex = rowIndex + 1

                    'End of row will add the next line in file.
                    .WriteLine("")
                    index = 0

                Next

                ' An empty result still gets its header line plus this marker line, which HasData
                ' checks for, so the header stays readable by GetAvailableFieldNames.
                If rowsCount = 0 Then
                    .WriteLine("No data is available")
                End If
                generationStep = 7

                .Close()

                isDataWritten = True

            End With
        Catch ex As Exception
            isDataWritten = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            If fileWriter IsNot Nothing Then
                fileWriter.Dispose()
            End If
        End Try

        Return isDataWritten
    End Function

#End Region

    ''' <summary>
    ''' Removes both processed copies. File.Delete does nothing for a missing path but throws for a
    ''' Nothing one, and without a handler here that exception reaches the Catch in DoComparison.
    ''' </summary>
    Private Sub DeleteProcessedFiles()
        File.Delete(_processedReferenceFilePath)
        File.Delete(_processedTargetFilePath)
    End Sub

    ''' <summary>
    ''' Wraps the value's text in double quotes for CSV and log output; a Nothing value throws at
    ''' ToString.
    ''' </summary>
    Private Function DblQuotes(ByVal data As Object) As String
        Return """" & data.ToString() & """"
    End Function


    ''' <summary>
    ''' Get the list of field names available in the processed files
    ''' </summary>
    ''' <returns>Returns true if list of field names obtained from the processed file</returns>
    ''' <remarks></remarks>
    Private Function GetAvailableFieldNames(ByVal filePath As String, ByRef listOfFieldNames As List(Of String)) As Boolean
        ' Reads only the first record of the CSV with TextFieldParser and appends each non-empty
        ' name that does not contain NoName, creating the list when it is Nothing. It does not
        ' clear the list, so callers clear it when they need a fresh set. The trailing comma on
        ' each WriteToCsv line gives an empty last field, which the length test skips.
        Dim fieldNames As String() = Nothing
        Dim reportFields As String = Nothing
        Dim hasFields As Boolean = False

        Try

            If File.Exists(filePath) Then
                Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(filePath)
                    parser.TextFieldType = FileIO.FieldType.Delimited
                    parser.SetDelimiters(",")
                    fieldNames = parser.ReadFields()

                    If Not fieldNames Is Nothing Then
                        If fieldNames.Length > 0 Then
                            If listOfFieldNames Is Nothing Then
                                listOfFieldNames = New List(Of String)
                            End If
                            For Each reportFields In fieldNames
                                If reportFields.Length > 0 AndAlso Not reportFields.Contains("NoName") Then
                                    listOfFieldNames.Add(reportFields.ToString())

                                End If
                            Next

                            ' True means the header had at least one field, even when every field
                            ' was filtered out.
                            hasFields = True
                        End If
                    End If
                End Using

            End If


        Catch ex As Exception
            hasFields = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name)
        Finally
            If fieldNames IsNot Nothing Then
                fieldNames = Nothing
            End If
        End Try

        Return hasFields
    End Function


#End Region

#Region "IDisposable Members"

    ''' <summary>
    ''' Releases both datasets and drops the key and field lists. The disposed flag is set after the
    ''' first call, so any later call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                If _comparedFilesListDataSet IsNot Nothing Then _
                _comparedFilesListDataSet.Dispose()
                If _resultDataSet IsNot Nothing Then
                    _resultDataSet.Dispose()
                End If
                If _listOfPrimaryKeys IsNot Nothing Then
                    _listOfPrimaryKeys = Nothing
                End If
                If _listOfReferenceFileFieldNames IsNot Nothing Then
                    _listOfReferenceFileFieldNames = Nothing
                End If
                GC.SuppressFinalize(Me)
            End If
        End If
        Me.disposed = True
    End Sub

    Private Sub TestClassLifeTime()
        'If Disposed is true then throw exception
        If Me.disposed Then
            Throw New ObjectDisposedException(Me.GetType.ToString(), "This object has been disposed.")
        End If
    End Sub

#End Region

#Region "UnusedCode"
    Private Function WriteToXML(ByVal fileName As String) As Boolean
        Dim stream As New FileStream(fileName, FileMode.Create)
        Dim isWritten As Boolean
        Dim textWriter As New XmlTextWriter(stream, System.Text.Encoding.Unicode)

        isWritten = False

        Try

            If File.Exists(fileName) Then
                'write the declaration node
                textWriter.WriteProcessingInstruction("xml", "version='1.0'")
                _resultDataSet.Tables(0).WriteXml(textWriter, System.Data.XmlWriteMode.WriteSchema)
                isWritten = True

            End If

        Catch ex As Exception
            isWritten = False
            MessageBox.Show(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            textWriter.Close()
            stream.Close()
            If stream IsNot Nothing Then
                stream.Dispose()
            End If
        End Try

        Return isWritten
    End Function

    Private Sub ReadXml(ByVal sourceFile As String)
        Dim dataset As New DataSet
        Dim textReader As XmlTextReader
        Dim streamReader As StreamReader

        Try
            dataset.ReadXml("C:\newcomer.xml", XmlReadMode.Auto)

            streamReader = New StreamReader("C:\newcomer.xml")
            textReader = New XmlTextReader(streamReader)

            While textReader.Read
                Select Case textReader.NodeType
                    Case XmlNodeType.Element
                        Console.Write("<" & textReader.Name)
                        If textReader.HasAttributes Then
                            While textReader.MoveToNextAttribute
                                Console.Write(" {0}='{1}'", _
                                    textReader.Name, textReader.Value)
                            End While
                        End If
                        Console.WriteLine(">")
                    Case XmlNodeType.Text
                        Console.WriteLine(textReader.Value)
                    Case XmlNodeType.EndElement
                        Console.Write("</" & textReader.Name)
                        Console.WriteLine(">")
                End Select
            End While
        Catch ex As Exception
            MessageBox.Show(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function CreateFile(ByVal filePath As String) As Boolean
        Dim settingFile As FileStream = Nothing
        Dim fileCreated As Boolean = False
        Try
            If Not File.Exists(filePath) Then
                settingFile = New FileStream(filePath, FileMode.Create)
                If Not settingFile Is Nothing Then
                    settingFile.Close()
                    settingFile = Nothing
                End If
            End If
            fileCreated = True

        Catch ex As Exception
            fileCreated = False
            MessageBox.Show(ex.Message, System.Reflection.MethodBase.GetCurrentMethod.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return fileCreated
    End Function
#End Region

End Class
