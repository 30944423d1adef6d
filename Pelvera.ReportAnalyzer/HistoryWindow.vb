Imports System
Imports System.IO
Imports Pelvera.ReportProcessor
Imports System.Data
Imports System.Reflection


''' <summary>
''' Lists past comparison runs in a grid. Each row has a link that reopens the saved output through
''' Manager, but only if the output file's last write time still matches the time stored with the
''' run.
''' </summary>
Public Class HistoryWindow

    ' Variable Declarations 
    Dim _errorLogFilePath As String
    Dim _productName As String

    ''Constant Declarations

    ' - Link Text for the column which displays the link for viewing the output file
    Const _LINK_COLUMN_NAME As String = "Output_Link"

    ' - Content for the link column
    Const _LINK_COLUMN_CONTENT As String = "Show Output"

    Dim count As Integer = 0

    ''' <summary>
    ''' The log path is used for logging and also gates ShowHistory, which shows nothing unless this
    ''' file already exists.
    ''' </summary>
    Sub New(ByVal errorLogFilePath As String)

        InitializeComponent()
        _errorLogFilePath = errorLogFilePath

    End Sub


    ''' <summary>
    ''' This function is used to display the history data in the grid.
    ''' </summary>
    Function ShowHistory(ByRef comparedFilesListDataset As DataSet, ByVal productName As String) As Boolean

        Dim rowIndex As Integer

        ' Any early exit returns False: missing log file, Nothing dataset, no tables or no rows.
        ShowHistory = False

        Try

            _productName = productName

            If File.Exists(_errorLogFilePath) = True Then

                If comparedFilesListDataset Is Nothing = False Then

                    If comparedFilesListDataset.Tables.Count > 0 Then

                        If comparedFilesListDataset.Tables(0).Rows.Count > 0 Then

                            ' If the Reference_Report_Date empty for Legacy history(In XML), then delete this record which represents empty or blank row
                            If CStr(comparedFilesListDataset.Tables(0).Rows(0).Item("Reference_Report_Date")) = "12:00:00 AM" Then
                                ' A placeholder first row is dropped only when real rows follow. A
                                ' placeholder alone leaves ShowHistory False and logs the list as
                                ' empty.
                                If comparedFilesListDataset.Tables(0).Rows.Count > 1 Then
                                    ' History has valid records, So remove this record
                                    comparedFilesListDataset.Tables(0).Rows.RemoveAt(0)
                                    ShowHistory = True
                                End If
                            Else
                                ShowHistory = True
                            End If

                            If ShowHistory = True Then

                                ' This adds a column to the caller's table, so showing the same
                                ' dataset twice fails on the duplicate column name and returns
                                ' False.
                                comparedFilesListDataset.Tables(0).Columns.Add(_LINK_COLUMN_NAME)

                                For rowIndex = 0 To comparedFilesListDataset.Tables(0).Rows.Count - 1

                                    ' Display the link in the virtually created download column for all rows
                                    comparedFilesListDataset.Tables(0).Rows(rowIndex)(_LINK_COLUMN_NAME) = _LINK_COLUMN_CONTENT

                                Next

                                ' Bind the grid with the dataset
                                ApplyDataSourceToGridView(comparedFilesListDataset.Tables(0))

                                ' Change the style of download link column to blue as links
                                dgHistory.Columns(_LINK_COLUMN_NAME).DefaultCellStyle.ForeColor = System.Drawing.Color.Blue
                                dgHistory.Refresh()

                            Else
                                WriteToLog("Compared files list is empty.", MethodBase.GetCurrentMethod.Name)
                            End If

                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            ' Any exception, including one from binding, is logged and reported as False.
            ShowHistory = False
            WriteToLog(ex.Message, MethodBase.GetCurrentMethod.Name)
        End Try

    End Function


    ''' <summary>
    ''' This function is used to apply the result table as the data source for the dgHistory grid
    ''' </summary>
    ''' <param name="resultTable">Table holding the file Properties history to be shown in the list Panel</param>
    Private Sub ApplyDataSourceToGridView(ByVal resultTable As System.Data.DataTable)

        Dim row As Object
        Dim generationDatevalue As DateTime
        Dim modifiedDatevalue As DateTime

        Try
            dgHistory.Visible = True
            dgHistory.Dock = DockStyle.Fill

            ' Columns 2 and 4 are rewritten in place as display text. If either fails CDate, the
            ' exception skips the remaining rows and the grid is never bound.
            For Each row In resultTable.Rows

                'index 2 holds the file generation date
                generationDatevalue = CDate(row(2).ToString)
                'index 4 holds the file modification date
                modifiedDatevalue = CDate(row(4).ToString)
                row(2) = Format(generationDatevalue, "dddd, MMM d yyyy hh:mm:ss tt")
                row(4) = Format(modifiedDatevalue, "dddd, MMM d yyyy hh:mm:ss tt")
            Next

            ' Bind the result table with the datagrid
            dgHistory.DataSource = resultTable

            ' Set up the Display Properties for the dgHistory grid 
            dgHistory.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
            dgHistory.BorderStyle = BorderStyle.Fixed3D
            dgHistory.AllowUserToAddRows = False
            dgHistory.AllowUserToDeleteRows = False
            dgHistory.EditMode = DataGridViewEditMode.EditProgrammatically
            dgHistory.ColumnHeadersVisible = True
            dgHistory.ScrollBars = ScrollBars.Both
            dgHistory.VirtualMode = True

            ' These columns should not be visible
            dgHistory.Columns("Compared_Results").Visible = False
            dgHistory.Columns("Compared_Results_Generated_On").Visible = False

        Catch ex As Exception
            WriteToLog(ex.Message, MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub

    ''' <summary>
    ''' This function is used to write error to an error log
    ''' </summary>
    ''' <param name="errorMessage">Error Message to be logged</param>
    ''' <param name="methodName">Name of the method where the error occurred</param>
    Private Sub WriteToLog(ByVal errorMessage As String, ByVal methodName As String)

        Dim writer As StreamWriter = Nothing
        Dim LOG_ENTRY As String = Nothing

        Try
            ' The log file is appended to, never created. Any failure is swallowed so logging
            ' never throws back into a Catch block.
            If File.Exists(_errorLogFilePath) Then
                writer = File.AppendText(_errorLogFilePath)
                writer.WriteLine()
                ' Entry layout is the current time, the class name with the method name joined
                ' directly after it, then the message in quotes.
                LOG_ENTRY = Now & "  " & "(Pelvera.ReportAnalyzer.HistoryWindow)" & methodName & "  " & DblQuotes(errorMessage)
                writer.Write(LOG_ENTRY)
                writer.WriteLine()

            End If
        Catch ex As Exception
            'Do nothing
        Finally
            If Not writer Is Nothing Then
                writer.Dispose()
                writer = Nothing
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Adds double quotes to the value supplied. 
    ''' </summary>
    ''' <param name="data">Data to which double quotes have to be added</param>
    ''' <returns>Returns a string double quoted around.</returns>
    ''' <remarks>Quotes are added before storing data in the audit table</remarks>
    Private Function DblQuotes(ByVal data As Object) As String

        ' data must not be Nothing, since ToString is called on it.
        DblQuotes = ControlChars.Quote & data.ToString & ControlChars.Quote

    End Function

    ''' <summary>
    '''  This method verifies the parameters 
    '''   and calls the show result in the filter tab window method 
    '''   and gets instance of the manager class 
    ''' </summary>
    ''' <param name="referenceFilePath">Reference File Path</param>
    ''' <param name="targetFilePath">Target Folder Path</param>
    ''' <param name="outputFilePath">Output File Path</param>
    Private Function ShowComparedOutput(ByVal referenceFilePath As String, ByVal targetFilePath As String, ByVal outputFilePath As String, Optional ByVal productName As String = Nothing) As Boolean

        Dim reportManager As Manager = Nothing
        Dim listOfPrimaryKeys() As String = Nothing
        Dim listOfReferenceFileFieldNames As List(Of String) = Nothing
        Dim reportName As String

        ShowComparedOutput = False

        Try

            reportManager = New Manager(_errorLogFilePath)

            reportName = System.IO.Path.GetFileNameWithoutExtension(referenceFilePath)

            If productName = "ARKSP" Then

                'ARK Docs for comparison were selected for comparison so modifying the ReportName
                Dim arrayBasedOnReportNameAndGroupingInfo() As String = Nothing

                ' Split always returns at least one element, so element 0 is the text before the
                ' first "[". For example "Sales[East]" gives "Sales".
                arrayBasedOnReportNameAndGroupingInfo = reportName.Split("["c)

                If arrayBasedOnReportNameAndGroupingInfo.Length > 0 Then
                    'since 'reportname[groupingInfo] - groupinginfo consists of grouping field Value hence report name will be in the first index.
                    reportName = Nothing
                    reportName = arrayBasedOnReportNameAndGroupingInfo(0)
                End If

            End If

            ' The key lists on the manager are only filled after this call returns True, so they
            ' must be read after it.
            If reportManager.GetPrimaryKeysList(_productName, reportName, outputFilePath) = True Then

                listOfPrimaryKeys = reportManager._listOfPrimaryKeys
                listOfReferenceFileFieldNames = reportManager._listOfReferenceFileFieldNames
                ShowComparedOutput = reportManager.ShowResultWithFilterTabs(outputFilePath, referenceFilePath, targetFilePath, listOfPrimaryKeys, listOfReferenceFileFieldNames, _errorLogFilePath)

            Else

                ShowComparedOutput = False
                WriteToLog("Unable to show the compared output. verify the 'ComparisonSettings.xml' file.", MethodBase.GetCurrentMethod.Name)

            End If

        Catch ex As Exception
            ShowComparedOutput = False
            WriteToLog(ex.Message, MethodBase.GetCurrentMethod.Name)
        Finally
            ' The manager is disposed whether showing succeeded, failed or threw.
            If reportManager Is Nothing = False Then
                reportManager.Dispose()
            End If
        End Try

    End Function

    Private Sub dgHistory_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgHistory.CellContentClick

        Dim referenceFolderPath As String
        Dim targetFolderPath As String
        Dim outputFilePath As String
        Dim outputCreatedDateInString As String

        Try

            ' If the click happened on the row
            If e.RowIndex >= 0 Then

                ' If the clicked column is the link column
                If e.ColumnIndex = dgHistory.Columns(_LINK_COLUMN_NAME).Index Then

                    ' get the paths from the table
                    referenceFolderPath = dgHistory(dgHistory.Columns("Reference_Folder").Index, e.RowIndex).ToolTipText
                    targetFolderPath = dgHistory(dgHistory.Columns("Compared_Folder").Index, e.RowIndex).ToolTipText
                    outputFilePath = CStr(dgHistory(dgHistory.Columns("Compared_Results").Index, e.RowIndex).Value)
                    outputCreatedDateInString = CStr(dgHistory(dgHistory.Columns("Compared_Results_Generated_On").Index, e.RowIndex).Value)

                    ' The match is by text, so the stored value must be in the same form CStr
                    ' gives for a DateTime. Any later write to the file, or its removal, leads to
                    ' the warning.
                    If outputCreatedDateInString = CStr(GetFileLastModifiedTime(outputFilePath)) Then

                        ' A failure here is only logged. The user sees no message.
                        If ShowComparedOutput(referenceFolderPath, targetFolderPath, outputFilePath, _productName) = False Then
                            WriteToLog("Unable to show the compared output.", MethodBase.GetCurrentMethod.Name)
                        End If

                    Else
                        MessageBox.Show("Unable to find the output file.It has been edited or deleted by the user.", "Show History", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                End If
            End If

        Catch ex As Exception
            WriteToLog(ex.Message, MethodBase.GetCurrentMethod.Name)
        End Try

    End Sub


    ''' <summary>
    ''' This function is used to get the last modified time of a file
    ''' </summary>
    ''' <returns>Returns last modified time of the file</returns>
    Private Function GetFileLastModifiedTime(ByVal filePath As String) As DateTime

        Dim fileInfo As FileInfo = Nothing

        Try

            ' When the file is missing, the default DateTime is returned. The caller's comparison
            ' then fails unless the stored text equals that value.
            If File.Exists(filePath) Then

                fileInfo = New FileInfo(filePath)

                GetFileLastModifiedTime = fileInfo.LastWriteTime

                fileInfo.Refresh()

            End If

        Catch ex As Exception
            WriteToLog(ex.Message, MethodBase.GetCurrentMethod.Name)
        Finally
            If fileInfo IsNot Nothing Then
                fileInfo = Nothing
            End If
        End Try

    End Function

    Private Sub dgHistory_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgHistory.CellFormatting


    End Sub

    Private Sub dgHistory_CellMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgHistory.CellMouseMove

        Dim index As Long

        ' Check mouse pointer hovering the column in which links are there
        If (e.ColumnIndex = dgHistory.Columns(_LINK_COLUMN_NAME).Index) Then

            ' When mouse is moving over the link column set Tooltip for every cell in the column which displays the link
            For index = 0 To dgHistory.Rows.Count - 1
                ' Tooltips are reassigned on every row each time the mouse moves over the link
                ' column.
                dgHistory.Rows(CInt(index)).Cells(_LINK_COLUMN_NAME).ToolTipText = "Click here to view the output"
            Next

            ' Changes the cursor as hand
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Hand

        Else
            ' Removes the hand cursor for other columns
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If

    End Sub


    Private Sub HistoryWindow_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Dispose()

    End Sub

    ''' <summary>
    ''' This runs on first show, so ShowHistory must be called before the form is shown, or there
    ''' are no rows to shorten.
    ''' </summary>
    Private Sub HistoryWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim refFolder As String
        Dim compFolder As String

        Dim i As Long
        Try
            'Set tooltip text
            For i = 0 To dgHistory.Rows.Count - 1

                'Add Tooltip for every cell in a row
                dgHistory.Rows(CInt(i)).Cells(1).ToolTipText = CStr(dgHistory.Rows(CInt(i)).Cells(1).Value)

                'Extract the folder name from the path string
                refFolder = System.IO.Path.GetDirectoryName(CStr(dgHistory.Rows(CInt(i)).Cells(1).Value))
                ' Keeps the last folder of the file's directory. For example "C:\a\b\rep.xml"
                ' becomes "C:\a\b" and then "b".
                refFolder = Mid(refFolder, InStrRev(refFolder, "\") + 1)

                'Populate the grid cells with extracted folder names
                dgHistory.Rows(CInt(i)).Cells(1).Value = refFolder
            Next

            ' The same shortening is applied to the compared-side paths in column 3.
            For i = 0 To dgHistory.Rows.Count - 1

                'Add Tooltip for every cell in a row
                dgHistory.Rows(CInt(i)).Cells(3).ToolTipText = CStr(dgHistory.Rows(CInt(i)).Cells(3).Value)

                'Extract the folder name from the path string
                compFolder = System.IO.Path.GetDirectoryName(CStr(dgHistory.Rows(CInt(i)).Cells(3).Value))
                compFolder = Mid(compFolder, InStrRev(compFolder, "\") + 1)

                'Populate the grid cells with extracted folder names
                dgHistory.Rows(CInt(i)).Cells(3).Value = compFolder
            Next

        Catch ex As Exception

        End Try

    End Sub

End Class
