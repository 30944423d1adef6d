' Turns a reference report file and a target report file into trimmed CSV copies for comparison,
' using per-report settings read from an XML file in the client application folder. ProcessFiles
' drives the flow: it checks that the settings file exists, which also records its path in
' ComparisonSettingsFilePath, then validates the inputs. It loads the settings into a DataSet and
' lets GetPrimaryKeys pick the row for the report, and then writes one processed copy of each
' input file. The matched row fills ListOfPrimaryKeys and _noOfLinesToBeRemoved, and
' PrepareProcessedFile reads that count while copying, so settings must be loaded before files are
' prepared. Failures are written to an error log and show up as False or Nothing rather than as
' exceptions.
Imports System.IO
Imports System.Data

Public Class Processor : Implements IDisposable

    'Private variables
    Private Const _COMPARISON_SETTINGS_FILE_NAME As String = "ComparisonSettings.xml"
    ''' <summary>
    ''' Count of leading lines dropped from comma-separated input. It is taken from column 0 of the
    ''' matched settings row and read by PrepareProcessedFile.
    ''' </summary>
    Private _noOfLinesToBeRemoved As Integer
    ''' <summary>
    ''' Set by ProcessFiles only after the inputs pass validation. Processed files go into its
    ''' ProcessedFiles subfolder, and IsSettingsFileExists looks for the settings file here.
    ''' </summary>
    Private _clientApplicationFolder As String
    ''' <summary>
    ''' Stays Nothing unless the constructor found an existing file. In that case WriteToLog writes
    ''' nothing and IsValidInput rejects every call.
    ''' </summary>
    Private _errorLogFilePath As String

    'Public Variables
    Public ComparisonSettingsFilePath As String
    ''' <summary>
    ''' Key column names for the last matched report, rebuilt by GetPrimaryKeys and handed back to
    ''' callers by ProcessFiles.
    ''' </summary>
    Public ListOfPrimaryKeys As String()
    Public _CurrentApplicationpath As String
    Public Property CurrentApplicationPath() As String
        Get
            Return _CurrentApplicationpath
        End Get
        Set(ByVal Value As String)
            _CurrentApplicationpath = Value
        End Set
    End Property
    ''' <summary>
    ''' The path is kept only when the file already exists; the log file is never created here.
    ''' </summary>
    Public Sub New(ByVal errorLogFilePath As String)
        If File.Exists(errorLogFilePath) Then
            _errorLogFilePath = errorLogFilePath
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when both processed files were written. The ByRef outputs are assigned
    ''' only on the paths that reach them, so they stay untouched when the settings file, the inputs
    ''' or the report settings fail. Any exception is logged and gives False.
    ''' </summary>
    Public Function ProcessFiles(ByVal referenceFile As String, ByVal targetFile As String, ByVal productName As String, ByVal applicationFolder As String, _
                                 ByRef processedReferenceFile As String, ByRef processedTargetFile As String, ByRef primaryKeysList() As String) As Boolean
        Dim reportName As String
        Dim success As Boolean = False
        Try
            If IsSettingsFileExists_Compare(applicationFolder) Then
                success = IsValidInput(referenceFile, targetFile, productName, applicationFolder)
                If success Then
                    ' Must be set before PrepareProcessedFile runs, because the output path is
                    ' built from this folder.
                    _clientApplicationFolder = applicationFolder
                    reportName = Path.GetFileNameWithoutExtension(referenceFile)
                    ' For this product code a report name such as Sales[2] is cut to Sales, the
                    ' text before the first '['. Split returns a name without '[' whole as its
                    ' only element, so such a name stays unchanged.
                    If productName = "ARKSP" Then ' param is passed for rename reports in ARKSP project
                        Dim multiTabStrArray() As String = Nothing
                        multiTabStrArray = reportName.Split(New [Char]() {"["c})
                        If multiTabStrArray.Length > 0 Then
                            reportName = Nothing
                            reportName = multiTabStrArray(0)
                        End If
                    End If
                    ' Besides returning success, this sets _noOfLinesToBeRemoved and
                    ' ListOfPrimaryKeys, which the file preparation and the key output below
                    ' depend on.
                    success = GetComparisonSettings(productName, reportName)
                    If success Then
                        processedReferenceFile = PrepareProcessedFile(referenceFile, reportName, "REF", productName)
                        processedTargetFile = PrepareProcessedFile(targetFile, reportName, "TGT", productName)
                        ' Either path can come back Nothing when copying fails, and that makes the
                        ' whole call return False.
                        success = processedReferenceFile IsNot Nothing AndAlso processedTargetFile IsNot Nothing
                        primaryKeysList = ListOfPrimaryKeys
                    End If
                End If
            End If
        Catch ex As Exception
            success = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Reads the settings xml file and stores the information in data tables
    ''' </summary>
    Public Function GetPrimaryKeys(ByRef comparisonSettingsDataset As DataSet, ByVal productName As String, ByVal reportName As String) As Boolean
        ' Finds the table named after productName and, within it, the row whose Report column
        ' matches reportName, then copies that row's line count and key columns into fields. It
        ' returns True only if at least one non-null key was found.
        Dim success As Boolean = False
        Dim dataTable As DataTable = Nothing
        Dim dataRows As DataRow() = Nothing
        Dim dataRow As DataRow = Nothing
        Dim reportDetails As String
        Dim primaryKeysList As New List(Of String)
        Dim primaryKeyCount As Integer = 0


        Dim multiTabStrArray() As String
        Try

            ' Same cut at '[' as in ProcessFiles, so callers may pass the full report name.
            If productName = "ARKSP" Then ' param is passed for rename reports in ARKSP project
                If reportName.Contains("[") Then
                    multiTabStrArray = reportName.Split(New [Char]() {"["c})
                    reportName = multiTabStrArray(0).ToString()
                End If
            End If

            If Not comparisonSettingsDataset Is Nothing Then
                If comparisonSettingsDataset.Tables.Count > 0 Then
                    dataTable = New DataTable
                    ' ReadXml names tables after XML elements, so the product name must match an
                    ' element name. Tables(name) gives Nothing when it does not, which leads to
                    ' the invalid product log below.
                    dataTable = comparisonSettingsDataset.Tables(productName)
                    If Not dataTable Is Nothing Then
                        'Replaces – with hyphen to handle report names which contain hyphen
                        If dataTable.Rows.Count > 0 Then
                            dataRows = dataTable.Select
                            If Not dataRows Is Nothing Then
                                If dataRows.Length > 0 Then
                                    ' Every row is checked, so if several rows match,
                                    ' _noOfLinesToBeRemoved ends up with the value from the last
                                    ' one.
                                    For Each dataRow In dataRows
                                        If Not dataRow Is Nothing Then
                                            reportDetails = dataRow.Item("Report")

                                            ' Both sides have en dashes turned into hyphens and
                                            ' the comparison ignores case, so 'A – B' in the
                                            ' settings matches 'a - b' taken from a file name.
                                            If Not reportDetails Is Nothing AndAlso reportDetails.Contains("–") Then
                                                reportDetails = reportDetails.Replace("–", "-")
                                            End If

                                            If reportName.Contains("–") Then
                                                reportName = reportName.Replace("–", "-")
                                            End If

                                            If String.Compare(reportDetails, reportName, StringComparison.OrdinalIgnoreCase) = 0 Then
                                                ' Column 0 holds the number of lines to drop, column
                                                ' 1 is skipped, and each non-null column from index
                                                ' 2 on is a key column. For example, a row 3, x, Id,
                                                ' Date gives 3 lines and the keys Id and Date. A
                                                ' non-numeric column 0 throws, and the Catch logs it
                                                ' as a failure.
                                                _noOfLinesToBeRemoved = CType(dataRow.Item(0).ToString, Integer)
                                                For columnCount = 2 To dataRow.ItemArray.Length - 1
                                                    If Not dataRow.Item(columnCount) Is DBNull.Value Then
                                                        primaryKeysList.Add(dataRow.Item(columnCount).ToString)
                                                    End If
                                                Next
                                                ' A match with no key columns leaves success False,
                                                ' so the report counts as not found even though the
                                                ' line count was already stored.
                                                If primaryKeysList.Count > 0 Then
                                                    ReDim ListOfPrimaryKeys(primaryKeysList.Count - 1)
                                                    For primaryKeyCount = 0 To primaryKeysList.Count - 1
                                                        If Not primaryKeysList(primaryKeyCount) Is Nothing Then
                                                            ListOfPrimaryKeys(primaryKeyCount) = primaryKeysList(primaryKeyCount).ToString
                                                            success = True
                                                        End If
                                                    Next
                                                End If ' End If of primaryKeysList.Count > 0 
                                            End If
                                        End If  ' End If of Not dataRow Is Nothing 
                                    Next

                                End If    ' End If of dataRows.Length > 0
                                ' This is logged only when the table had rows; an empty product
                                ' table returns False without a log entry.
                                If success = False Then
                                    WriteToLog("Unable to retrieve the report settings for '" + reportName + " '. Update the 'ComparisonSettings.xml' file with specified report details.", System.Reflection.MethodBase.GetCurrentMethod().Name)
                                End If
                            End If                  ' End If of Not dataRows Is Nothing 
                        End If    ' End If of  dataTable.Rows.Count > 0
                    Else
                        success = False
                        WriteToLog("Invalid product name... verify the 'ComparisonSettings.xml' file.", System.Reflection.MethodBase.GetCurrentMethod().Name)
                    End If
                End If              ' Comparisonsettings.Tables.Count > 0 
            End If                  ' End If of Not comparisonSettingsDataset Is Nothing
        Catch ex As Exception
            success = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            If Not dataTable Is Nothing Then dataTable.Dispose()
            If Not dataRow Is Nothing Then dataRow = Nothing
            If Not dataRows Is Nothing Then dataRows = Nothing
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Only the key array is released. Readers and writers are closed inside the methods that open
    ''' them.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Not ListOfPrimaryKeys Is Nothing Then
            ListOfPrimaryKeys = Nothing
        End If
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Depends on _clientApplicationFolder, which only ProcessFiles sets. Like the other existence
    ''' checks, it also stores ComparisonSettingsFilePath for later reads.
    ''' </summary>
    Public Function IsSettingsFileExists() As Boolean
        Dim successExecution As Boolean = False
        Dim applicationDirectoryPath As String
        Try
            applicationDirectoryPath = _clientApplicationFolder

            ComparisonSettingsFilePath = applicationDirectoryPath + "\" + _COMPARISON_SETTINGS_FILE_NAME
            If System.IO.File.Exists(ComparisonSettingsFilePath) Then
                successExecution = True
            Else
                WriteToLog("Unable to find the source file '" + _COMPARISON_SETTINGS_FILE_NAME + "'", System.Reflection.MethodBase.GetCurrentMethod().Name)
            End If
        Catch ex As Exception
            successExecution = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        Return successExecution
    End Function
    Public Function IsSettingsFileExists_Compare(ByVal inputpath As String) As Boolean
        Dim successExecution As Boolean = False
        Dim applicationDirectoryPath As String
        Try
            ' In VB a Nothing string equals "", so both an empty and a Nothing folder give False
            ' without a log entry. The path stored here is the one GetComparisonSettings opens.
            If inputpath <> "" Then
                applicationDirectoryPath = inputpath
                ComparisonSettingsFilePath = applicationDirectoryPath + "\" + _COMPARISON_SETTINGS_FILE_NAME
                If System.IO.File.Exists(ComparisonSettingsFilePath) Then
                    successExecution = True
                Else
                    WriteToLog("Unable to find the source file '" + _COMPARISON_SETTINGS_FILE_NAME + "'", System.Reflection.MethodBase.GetCurrentMethod().Name)
                End If

            End If
        Catch ex As Exception
            successExecution = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        Return successExecution
    End Function

    Public Function IsSettingsFileExists_orginal() As Boolean
        Dim successExecution As Boolean = False
        Dim applicationDirectoryPath As String
        Try
            ' Looks in the folder of the running program instead of a folder given by the caller.
            applicationDirectoryPath = My.Application.Info.DirectoryPath
            ComparisonSettingsFilePath = applicationDirectoryPath + "\" + _COMPARISON_SETTINGS_FILE_NAME
            If System.IO.File.Exists(ComparisonSettingsFilePath) Then
                successExecution = True
            Else
                WriteToLog("Unable to find the source file '" + _COMPARISON_SETTINGS_FILE_NAME + "'", System.Reflection.MethodBase.GetCurrentMethod().Name)
            End If
        Catch ex As Exception
            successExecution = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name)
        End Try
        Return successExecution
    End Function
    ''' <summary>
    ''' Checks run in order and stop at the first failure, logging only that one. The error log
    ''' check comes last, and its own failure cannot be recorded because WriteToLog needs that same
    ''' file.
    ''' </summary>
    Private Function IsValidInput(ByVal referenceFilePath As String, ByVal targetFilePath As String, ByVal productName As String, ByVal applicationFolder As String) As Boolean
        Dim successExecution As Boolean = False
        If Not File.Exists(referenceFilePath) Then
            WriteToLog("Unable to find the source file '" + referenceFilePath + "'", System.Reflection.MethodBase.GetCurrentMethod().Name)
        ElseIf Not File.Exists(targetFilePath) Then
            WriteToLog("Unable to find the source file '" + targetFilePath + "'", System.Reflection.MethodBase.GetCurrentMethod().Name)
        ElseIf productName.Length = 0 Then
            WriteToLog("Invalid Product name", System.Reflection.MethodBase.GetCurrentMethod().Name)
        ElseIf applicationFolder.Length = 0 Then
            WriteToLog("Specified application path is invalid", System.Reflection.MethodBase.GetCurrentMethod().Name)
        ElseIf Not File.Exists(_errorLogFilePath) Then
            WriteToLog("Specified error log file is invalid", System.Reflection.MethodBase.GetCurrentMethod().Name)
        Else
            successExecution = True
        End If
        Return successExecution
    End Function
    ''' <summary>
    ''' Loads the whole settings XML into a new DataSet on each call and passes it to
    ''' GetPrimaryKeys. A missing file or malformed XML makes ReadXml throw, which ends in a logged
    ''' False. The DataSet is disposed before returning, so only what GetPrimaryKeys copied into
    ''' fields is kept.
    ''' </summary>
    Private Function GetComparisonSettings(ByVal productName As String, ByVal reportName As String) As Boolean
        Dim success As Boolean = False
        Dim comparisonSettingsDataSet As DataSet = Nothing
        Dim tempDataSet As New DataSet
        Try
            If (productName.Length > 0) And (reportName.Length > 0) Then
                If ComparisonSettingsFilePath.Length > 0 Then
                    comparisonSettingsDataSet = New DataSet()
                    comparisonSettingsDataSet.ReadXml(ComparisonSettingsFilePath)
                    If Not comparisonSettingsDataSet Is Nothing Then
                        If comparisonSettingsDataSet.Tables.Count > 0 Then
                            success = GetPrimaryKeys(comparisonSettingsDataSet, productName, reportName)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            success = False
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            If Not comparisonSettingsDataSet Is Nothing Then
                comparisonSettingsDataSet.Dispose()
            End If
        End Try
        Return success
    End Function
    ''' <summary>
    ''' Copies the source file line by line into a new file under ProcessedFiles, dropping header
    ''' lines, and returns the new path.
    ''' </summary>
    Private Function PrepareProcessedFile(ByVal sourceFilePath As String, ByVal reportName As String, ByVal reportID As String, Optional ByVal productName As String = Nothing) As String

        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing
        Dim inputLine As String
        Dim lineNo As Long = 1
        Dim outputFileName As String = Nothing
        Try
            If sourceFilePath.Length > 0 Then

                outputFileName = PrepareProcessedFilePath(sourceFilePath, reportName, reportID)

                reader = New StreamReader(sourceFilePath)
                writer = New StreamWriter(outputFileName)

                Dim commaCount_T As Integer = 0, firstBlankLine As Integer = 0
                Do
                    inputLine = reader.ReadLine
                    ' Commas are added to one running total over all lines read before the first
                    ' blank line, not counted per line.
                    If firstBlankLine = 0 AndAlso inputLine IsNot Nothing Then
                        For Each cha In inputLine
                            If CStr(cha) = "," Then
                                commaCount_T = commaCount_T + 1
                            End If
                        Next
                    End If
                    ' Fewer than two commas so far means the header block is taken to end at blank
                    ' lines. Nothing is written until two empty lines have passed, and after that
                    ' each non-empty line is copied. For example, Title, blank, blank, a,b gives
                    ' just a,b.
                    If commaCount_T < 2 Then
                        ' A Nothing string equals "" in VB comparison, so the end of the file also
                        ' counts as a blank line here.
                        If inputLine = "" Then
                            firstBlankLine = firstBlankLine + 1
                        End If
                        If firstBlankLine >= 2 And inputLine <> "" Then
                            writer.WriteLine(inputLine)
                        End If
                    Else
                        If (lineNo > _noOfLinesToBeRemoved And inputLine IsNot Nothing And inputLine <> "") Then
                            writer.WriteLine(inputLine)
                        End If
                    End If
                    ' lineNo starts at 1 and counts every line read, blank ones included.
                    lineNo = lineNo + 1
                Loop While inputLine IsNot Nothing
                'Flush to get whole content back to the disk
                writer.Flush()
            End If
        Catch ex As Exception
            ' A failure partway through the copy yields Nothing, so ProcessFiles returns False
            ' even if part of the file was written.
            outputFileName = Nothing
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            ' The writer is closed before the reader, and each is closed whether or not the copy
            ' succeeded.
            If Not writer Is Nothing Then
                writer.Close()
                writer.Dispose()
            End If
            If Not reader Is Nothing Then
                reader.Close()
                reader.Dispose()
            End If
        End Try
        ' Errors are logged, not thrown. Nothing is returned when writing fails, when
        ' sourceFilePath is empty or when no path could be built.
        Return outputFileName
    End Function


    Private Function PrepareProcessedFilePath(ByVal sourceFilePath As String, ByVal reportName As String, ByVal reportId As String) As String
        Dim processedFilePath As String = Nothing
        Dim processedFilesFolder As String = Nothing
        Dim directoryInfo As DirectoryInfo = Nothing
        Dim currentDateString As String = Nothing
        Dim currentTimeString As String = Nothing
        Dim FinalDate As String = Nothing
        Dim currentDateTime As DateTime = Nothing
        Dim fileIndex As Integer = 1

        Try
            ' CreateDirectory also creates any missing parent folders.
            If Not Directory.Exists(_clientApplicationFolder + "\ProcessedFiles") Then
                directoryInfo = Directory.CreateDirectory(_clientApplicationFolder + "\ProcessedFiles")
            End If
            ' Output names look like REF(day-Mon-year h'm's).csv with no zero padding, and the
            ' month abbreviation follows the current culture. The time uses apostrophes because
            ' colons are not allowed in Windows file names. Names only change once per second, so
            ' when a file with that name already exists a numbered suffix is added to keep it.
            currentDateString = Now.Day & "-" & MonthName(Now.Month, True) & "-" & Now.Year
            currentTimeString = Now.Hour & "'" & Now.Minute & "'" & Now.Second
            FinalDate = currentDateString + " " + currentTimeString
            processedFilePath = _clientApplicationFolder + "\ProcessedFiles\" + reportId + "(" + FinalDate + ").csv"
            ' Suffixes start at _1 and rise until a free name is found. For example, if
            ' REF(...).csv is taken, REF(...)_1.csv is tried next, then _2.
            While File.Exists(processedFilePath)
                processedFilePath = _clientApplicationFolder + "\ProcessedFiles\" + reportId + "(" + FinalDate + ")_" + fileIndex.ToString + ".csv"
                fileIndex = fileIndex + 1
            End While
        Catch ex As Exception
            ' On error the path built so far, possibly Nothing, is returned. A Nothing path makes
            ' the StreamWriter in PrepareProcessedFile throw, and that method logs the error.
            WriteToLog(ex.Message, System.Reflection.MethodBase.GetCurrentMethod().Name)
        Finally
            If Not directoryInfo Is Nothing Then
                directoryInfo = Nothing
            End If
        End Try
        Return processedFilePath
    End Function
    ''' <summary>
    ''' Logs error messages
    ''' </summary>
    ''' <param name="errorMessage">Message to be logged</param>
    ''' <param name="methodName">Current method name</param>
    Private Sub WriteToLog(ByVal errorMessage As String, ByVal methodName As String)
        Dim tw As StreamWriter = Nothing
        Dim logContent As String = Nothing
        Try
            ' Writes only when the file already exists. The empty Catch keeps logging errors from
            ' reaching callers, so a failed log write is lost.
            If File.Exists(_errorLogFilePath) Then
                tw = System.IO.File.AppendText(_errorLogFilePath)
                tw.WriteLine()
                ' Each entry is a blank line, then the time, then the class tag run together with
                ' the method name, then the message in double quotes.
                logContent = Now & "  " + "(Pelvera.ReportProcessor.Processor)" + methodName + "  " + DblQuotes(errorMessage)
                tw.Write(logContent)
                tw.WriteLine()
            End If
        Catch ex As Exception

        Finally
            If Not tw Is Nothing Then tw.Dispose()
        End Try
    End Sub

    Friend Function DblQuotes(ByVal data As Object) As String
        ' Wraps the value's text in double quotes and leaves any quotes inside it as they are; a
        ' Nothing value throws.
        Return """" + data.ToString + """"
    End Function
End Class
