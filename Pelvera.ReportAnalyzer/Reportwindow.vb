' Shows a comparison report, kept as a delimited text file, in a read-only grid, and lets the user
' switch between added, deleted and modified rows through tabFilters. The constructor only stores
' the report path, key names and expected field names. SetInfo must run before any tab change,
' because it sets the folder names, log path and data flag that the filters read. Each view goes
' through FilterData: BuildFilterQuery writes a Jet text-driver query grouped on the keys,
' ExecuteFilterQuery runs it, and on the added and deleted tabs ProcessDatasetToFilterData keeps
' only rows from one folder. The modified tab shows key-ordered row pairs, colours the cells that
' differ and allows sorting only on key columns.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Data.OleDb

Public Class ReportWindow


    ''' <summary>
    ''' Key column names used to group, join and order rows and to mark headers; every loop that
    ''' reads them skips Nothing entries.
    ''' </summary>
    Private _listOfPrimaryKeys As String()
    ''' <summary>
    ''' Expected report columns that follow the two leading alias columns; their count sets how many
    ''' result columns ExecuteFilterQuery keeps and which headers the empty grid gets.
    ''' </summary>
    Private _listOfReferenceFileFieldNames As List(Of String)
    Private _sourceFilePath As String
    ''' <summary>
    ''' Set by SetInfo from HasData; while False, FilterData shows only empty headers instead of
    ''' running a query.
    ''' </summary>
    Private _isDataAvailable As Boolean = False

    Private _referenceFileID As String
    Private _targetFileID As String

    ''' <summary>
    ''' Folder paths whose last segment is matched against the Compared Folder Name column to tell
    ''' target rows from reference rows.
    ''' </summary>
    Private _referenceFilePathWithOutFileName As String
    Private _targetFilePathWithOutFileName As String

    ''' <summary>
    ''' Headers of the two leading grid columns; ExecuteFilterQuery counts them as the "+ 2" and
    ''' HighlightModifiedValues starts comparing after them.
    ''' </summary>
    Private Const _FILE_PATH_COLUMN_ALIAS As String = "Compared Folder Name"
    Private Const _FOLDER_NAME_COLUMN_ALIAS As String = "Report Date and Time"


    ''' <summary>
    ''' Stays Nothing until SetInfo runs; WriteToLog writes only when this names an existing file.
    ''' </summary>
    Private _errorLogFilePath As String

    ''' <summary>
    ''' Reads no files; the report is first opened when SetInfo calls HasData.
    ''' </summary>
    Sub New(ByVal sourceFilePath As String, ByVal listOfPrimaryKeys As String(), ByVal listOfReferenceFileFieldNames As List(Of String))
        MyBase.New()

        InitializeComponent()
        _listOfPrimaryKeys = listOfPrimaryKeys
        _listOfReferenceFileFieldNames = listOfReferenceFileFieldNames
        _sourceFilePath = sourceFilePath
    End Sub

    ''' <summary>
    ''' FilterData receives the tab index cast to this type, so tab 0 shows added rows, tab 1
    ''' deleted rows and tab 2 modified rows.
    ''' </summary>
    Public Enum ComparisonTypes
        Added = 0
        Deleted = 1
        Modified = 2
        AllTypes = 4
    End Enum

    ''' <summary>
    ''' Gets the information in the comparison taking place and filters the added, deleted and modified values based on the
    ''' input primary keys.
    ''' </summary>
    ''' <param name="referenceFilePath">Gets the path of the reference file for the comparison</param>
    ''' <param name="targetFilePath">Gets the path of the compared target file.</param>
    ''' <param name="errorLogFilePath">Stores the error log file path.</param>
    ''' <returns>True if comparison data is displayed without errors</returns>
    Public Function SetInfo(ByVal referenceFilePath As String, ByVal targetFilePath As String, ByVal errorLogFilePath As String) As Boolean

        SetInfo = False

        Try

            ' Each ID joins a role prefix and the file name, e.g. C:\Runs\Build42\data.csv gives
            ' "Target - data.csv".
            _referenceFileID = "Reference - " & Path.GetFileName(referenceFilePath)
            _targetFileID = "Target - " & Path.GetFileName(targetFilePath)

            ' Only the directories are kept; ProcessDatasetToFilterData later takes their last
            ' segment, e.g. Build42, as the folder value to match.
            _referenceFilePathWithOutFileName = Path.GetDirectoryName(referenceFilePath)
            _targetFilePathWithOutFileName = Path.GetDirectoryName(targetFilePath)

            ' Stored before HasData and FilterData run, so their failures can be logged.
            _errorLogFilePath = errorLogFilePath

            ' Assigning the index raises SelectedIndexChanged only when the value changes; if it
            ' fires here, the handler filters with the data flag left from any earlier call.
            tabFilters.SelectedIndex = 0

            ' Must run before the explicit FilterData below, which branches on this flag.
            _isDataAvailable = HasData(_sourceFilePath)

            tabFilters.SelectedIndex = 0

            ' FilterData is called directly because assigning 0 to an index that is already 0
            ' raises no event.
            If FilterData(tabFilters.SelectedIndex) Then

                EnableSortingOnAllColumns()

                HighlightPrimaryKeys()

                SetInfo = True
            End If

        Catch ex As Exception
            SetInfo = False

            ' Only exceptions thrown in this method reach the user as a message box; failures
            ' inside the helpers are logged and appear here only as a False result.
            MessageBox.Show(ex.Message, MethodInfo.GetCurrentMethod.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

        End Try

    End Function

    ''' <summary>
    ''' Applies the Data-Filters and the Data-Modifications on the Gridview when the tabFilters Tab is selected.
    ''' </summary>
    ''' <param name="sender">Returns a variable containing a reference to the current instance of Report Window.</param>
    ''' <param name="e">Provides additional event data. </param>
    Private Sub tabFilters_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabFilters.SelectedIndexChanged

        ' The tab index doubles as the ComparisonTypes value.
        Dim filterStatus As Boolean = FilterData(tabFilters.SelectedIndex)

        ' Headers are starred only after a successful filter; on the no-data path FilterData
        ' returns False and has already starred the headers itself.
        If filterStatus Then

            HighlightPrimaryKeys()
        End If

        ' The modified view colours row pairs and allows sorting only by key columns; the other
        ' tabs allow sorting on every column.
        If tabFilters.SelectedIndex = 2 Then

            HighlightModifiedValues()

            EnableSortingOnPrimaryKeyColumns()
        Else
            EnableSortingOnAllColumns()
        End If

    End Sub

    ''' <summary>
    ''' Displays then output Data onto the Data Grid.
    ''' </summary>
    ''' <param name="comparisonType">Defines the type of comparison.</param>
    Private Function FilterData(ByVal comparisonType As ComparisonTypes) As Boolean

        Dim queryString As String
        Dim filterStatus As Boolean = False
        Dim outFileName As String
        Dim resultDataset As DataSet = Nothing

        Try

            ' An empty report path leaves the grid untouched and returns False.
            If _sourceFilePath.Length > 0 Then

                ' Once data is available, the result is True unless an exception occurs, even when
                ' the query string is empty or the query fails, because filterStatus is set to
                ' True after this block.
                If _isDataAvailable Then

                    outFileName = Path.GetFileName(_sourceFilePath)

                    queryString = BuildFilterQuery(outFileName, comparisonType)

                    If queryString.Length > 0 Then

                        resultDataset = New DataSet

                        ' ExecuteFilterQuery replaces resultDataset through ByRef, so the instance
                        ' created above is disposed there and the replacement is disposed in
                        ' Finally.
                        If ExecuteFilterQuery(resultDataset, queryString) Then

                            If Not resultDataset Is Nothing Then

                                If resultDataset.Tables.Count > 0 Then

                                    If resultDataset.Tables(0).Rows.Count > 0 Then

                                        ' Modified rows come back ordered by key and include both
                                        ' folders, so they are bound as they are; the pairing in
                                        ' HighlightModifiedValues depends on that order.
                                        If tabFilters.SelectedIndex = 2 Then

                                            ApplyDataSourceToGridView(resultDataset.Tables(0))
                                            filterStatus = True
                                        Else

                                            ' On the added and deleted tabs, rows whose key occurs
                                            ' once are narrowed to those from the target folder or
                                            ' the reference folder respectively.
                                            If ProcessDatasetToFilterData(resultDataset, tabFilters.SelectedIndex) Then

                                                ApplyDataSourceToGridView(resultDataset.Tables("FinalResult"))

                                                filterStatus = True
                                            Else

                                                ' When no row belongs to the chosen folder, the rows
                                                ' are cleared but the table is kept, so the grid
                                                ' still shows the column headers.
                                                resultDataset.Tables(0).Rows.Clear()
                                                ApplyDataSourceToGridView(resultDataset.Tables(0))
                                                filterStatus = True
                                            End If
                                        End If
                                    Else

                                        ' A query with no rows is still bound, so the grid shows
                                        ' its headers.
                                        ApplyDataSourceToGridView(resultDataset.Tables(0))
                                        filterStatus = True
                                    End If

                                End If

                            End If

                        End If

                    End If

                    filterStatus = True

                Else

                    ' With no data, the grid gets unbound columns named after the two aliases and
                    ' the expected fields, so the user still sees the layout; filterStatus stays
                    ' False on this path.
                    dgReportData.Columns.Clear()

                    If _listOfReferenceFileFieldNames.Count > 0 Then

                        dgReportData.Columns.Add(_FILE_PATH_COLUMN_ALIAS, _FILE_PATH_COLUMN_ALIAS)
                        dgReportData.Columns.Add(_FOLDER_NAME_COLUMN_ALIAS, _FOLDER_NAME_COLUMN_ALIAS)

                        For index As Integer = 0 To _listOfReferenceFileFieldNames.Count - 1

                            dgReportData.Columns.Add(_listOfReferenceFileFieldNames(index), _listOfReferenceFileFieldNames(index))
                        Next

                        Call HighlightPrimaryKeys()

                    End If

                End If

            End If

        Catch ex As Exception
            filterStatus = False

            WriteToLog("Unable to compare the specified reports. Verify the input data.", MethodInfo.GetCurrentMethod.Name)

        Finally

            ' Resets the cursor on every path, including after an exception.
            System.Windows.Forms.Cursor.Current = Cursors.Arrow

            If Not resultDataset Is Nothing Then

                resultDataset.Dispose()
            End If

        End Try

        Return filterStatus
    End Function

    ''' <summary>
    ''' Checks whether the data is enough or not to proceed to analysis.
    ''' </summary>
    ''' <param name="filePath">Gets the file path of the file to be checked for the data status.</param>
    ''' <returns>Returns true if the data is available.</returns>
    Private Function HasData(ByVal filePath As String) As Boolean

        Dim directoryName As String()
        Dim fileName As String()
        Dim connection As String
        Dim dataAdapter As OleDb.OleDbDataAdapter = Nothing
        Dim resultDataset As DataSet = Nothing

        Dim dataStatus As Boolean = False

        Try

            ' The file must exist; a missing file is logged and counts as no data.
            If File.Exists(filePath) Then

                Dim outputDirectoryName As String = Path.GetDirectoryName(filePath)
                Dim outputFileName As String = Path.GetFileName(filePath)

                If outputDirectoryName.Length > 0 And outputFileName.Length > 0 Then

                    ' The Jet text driver treats the directory as the database and the file name
                    ' as the table, and HDR=Yes makes the first line the column names; e.g.
                    ' C:\Out\report.csv gives Data Source=C:\Out\ and table [report.csv].
                    connection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & outputDirectoryName & "\" & ";Extended Properties='text;HDR=Yes'"
                    dataAdapter = New OleDbDataAdapter("SELECT * FROM [" & outputFileName & "]", connection)

                    If Not dataAdapter Is Nothing Then

                        resultDataset = New DataSet
                        dataAdapter.Fill(resultDataset)

                        If Not resultDataset Is Nothing Then

                            If resultDataset.Tables.Count > 0 Then

                                ' An empty file, or one whose first data row starts with the
                                ' marker text, counts as no data; any other first row counts as
                                ' data.
                                If resultDataset.Tables(0).Rows.Count > 0 Then

                                    If Not resultDataset.Tables(0).Rows(0).Item(0) = "No data is available" Then
                                        dataStatus = True

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            Else
                dataStatus = False

                WriteToLog("Unable to find the output file.", MethodInfo.GetCurrentMethod.Name)

            End If

        Catch ex As Exception
            dataStatus = False

            WriteToLog(ex.Message, MethodInfo.GetCurrentMethod.Name)

        Finally

            If Not dataAdapter Is Nothing Then

                dataAdapter.Dispose()
            End If

            If Not resultDataset Is Nothing Then

                resultDataset.Dispose()
            End If
        End Try

        Return dataStatus

    End Function

    ''' <summary>
    ''' Gets the research type and builds the filter data to be displayed on the Grid.
    ''' </summary>
    ''' <param name="comparisonType">Gets the type of comparison.</param>
    ''' <returns>Data available flag.</returns>
    Private Function ProcessDatasetToFilterData(ByRef resultDataset As System.Data.DataSet, ByVal comparisonType As ComparisonTypes) As Boolean

        Dim searchText As String = Nothing
        Dim resultDataFound As Boolean = False
        Dim foundDataRows As DataRow() = Nothing

        Try

            ' FilterData reaches this method only from tabs 0 and 1, so only the Added and Deleted
            ' cases set a filter.
            Select Case comparisonType
                Case ComparisonTypes.Added

                    ' Builds a DataTable expression in which single quotes in the folder name are
                    ' doubled and the literal ends in a space, so the cell must hold the folder
                    ' name followed by one space; e.g. a target in C:\Runs\Build42 gives [Compared
                    ' Folder Name]='Build42 '.
                    searchText = "[Compared Folder Name]='" & Replace(Path.GetFileName(_targetFilePathWithOutFileName), "'", "''") & " '"
                    Exit Select

                Case ComparisonTypes.Deleted

                    searchText = "[Compared Folder Name]='" & Replace(Path.GetFileName(_referenceFilePathWithOutFileName), "'", "''") & " '"
                    Exit Select

                Case Else

                    Exit Select
            End Select

            foundDataRows = resultDataset.Tables(0).Select(searchText)

            If Not foundDataRows Is Nothing Then

                If foundDataRows.Length > 0 Then
                    ' Matching rows are copied into a separate table named FinalResult, which
                    ' FilterData binds instead of table 0; columns are added by name only, so they
                    ' take the default String type.
                    resultDataset.Tables.Add("FinalResult")

                    For Each dataColumnItem As DataColumn In resultDataset.Tables(0).Columns

                        resultDataset.Tables("FinalResult").Columns.Add(dataColumnItem.ToString())

                    Next

                    For Each dataRowItem As DataRow In foundDataRows

                        ' ItemArray values are placed by position, relying on FinalResult having
                        ' the same column order as table 0.
                        resultDataset.Tables("FinalResult").Rows.Add(dataRowItem.ItemArray)

                        resultDataFound = True
                    Next

                End If

            End If

        Catch ex As Exception
            resultDataFound = False

            WriteToLog(ex.Message, MethodInfo.GetCurrentMethod.Name)

        Finally

            If Not foundDataRows Is Nothing Then

                foundDataRows = Nothing
            End If

        End Try

        Return resultDataFound

    End Function

    ''' <summary>
    ''' Creates the query to filter the data based on the input primary key fields provided.
    ''' </summary>
    ''' <param name="sourceFileName">Gets the report name.</param>
    Private Function BuildFilterQuery(ByVal sourceFileName As String, ByVal comparisonType As ComparisonTypes) As String

        ' Builds a self-join in which a grouped inner query picks key values by how often they
        ' occur and the outer query returns every full row with those values. With keys ID and
        ' Name and file out.csv, the added or deleted query is SELECT REF.* FROM [out.csv] AS
        ' REF,(SELECT [ID],[Name] FROM [out.csv] GROUP BY [ID],[Name] HAVING count([ID])=1 AND
        ' count([Name])=1) AS TGT WHERE REF.[ID]=TGT.[ID] AND REF.[Name]=TGT.[Name].
        BuildFilterQuery = Nothing

        Try

            Dim primaryKey As String

            If Not _listOfPrimaryKeys Is Nothing Then

                If _listOfPrimaryKeys.Length > 0 Then

                    BuildFilterQuery = "SELECT REF.* FROM [" & sourceFileName.ToString() & "] AS REF,(SELECT "

                    For Each primaryKey In _listOfPrimaryKeys

                        If Not primaryKey Is Nothing Then

                            BuildFilterQuery = BuildFilterQuery & "[" & primaryKey.ToString() & "],"
                        End If

                    Next

                    ' Drops the trailing comma left by the loop; the same Mid trim follows each
                    ' comma-separated list below.
                    BuildFilterQuery = Mid(BuildFilterQuery, 1, Len(BuildFilterQuery) - 1)

                    BuildFilterQuery = BuildFilterQuery & " FROM [" & sourceFileName.ToString() & "]" & " GROUP BY "

                    For Each primaryKey In _listOfPrimaryKeys

                        If Not primaryKey Is Nothing Then

                            BuildFilterQuery = BuildFilterQuery & "[" & primaryKey.ToString() & "],"
                        End If

                    Next

                    BuildFilterQuery = Mid(BuildFilterQuery, 1, Len(BuildFilterQuery) - 1)

                    BuildFilterQuery = BuildFilterQuery & " HAVING"

                    ' A key combination found in one row only is treated as added or deleted, and
                    ' one found in several rows as modified.
                    If comparisonType = ComparisonTypes.Added Or comparisonType = ComparisonTypes.Deleted Then

                        For Each primaryKey In _listOfPrimaryKeys

                            If Not primaryKey Is Nothing Then

                                BuildFilterQuery = BuildFilterQuery & " count([" & primaryKey.ToString() & "])=1 AND"
                            End If

                        Next
                    Else

                        If comparisonType = ComparisonTypes.Modified Then

                            For Each primaryKey In _listOfPrimaryKeys

                                If Not primaryKey Is Nothing Then

                                    BuildFilterQuery = BuildFilterQuery & " count([" & primaryKey.ToString() & "])>1 AND"
                                End If

                            Next

                        End If

                    End If

                    ' Removes the trailing " AND" (four characters) after the last condition.
                    BuildFilterQuery = Mid(BuildFilterQuery, 1, Len(BuildFilterQuery) - 4)

                    BuildFilterQuery = BuildFilterQuery & ") AS TGT WHERE"

                    For Each primaryKey In _listOfPrimaryKeys

                        If Not primaryKey Is Nothing Then

                            BuildFilterQuery = BuildFilterQuery & " REF.[" & primaryKey.ToString() & "]=TGT.[" & primaryKey.ToString() & "] AND"
                        End If

                    Next

                    BuildFilterQuery = Mid(BuildFilterQuery, 1, Len(BuildFilterQuery) - 4)

                    ' Ordering by the keys places rows that share a key next to each other, which
                    ' HighlightModifiedValues needs in order to compare row pairs.
                    If comparisonType = ComparisonTypes.Modified Then

                        BuildFilterQuery = BuildFilterQuery & " ORDER BY"

                        For Each primaryKey In _listOfPrimaryKeys

                            If Not primaryKey Is Nothing Then

                                BuildFilterQuery = BuildFilterQuery & " REF.[" & primaryKey.ToString() & "],"
                            End If

                        Next

                        BuildFilterQuery = Mid(BuildFilterQuery, 1, Len(BuildFilterQuery) - 1)
                    End If

                End If

            Else
                ' Only a Nothing key list is logged; the empty string returned here makes
                ' FilterData skip the query.
                BuildFilterQuery = ""

                WriteToLog("Primary Keys List is empty.", MethodInfo.GetCurrentMethod.Name)
            End If

        Catch ex As Exception
            BuildFilterQuery = ""

            WriteToLog(ex.Message, MethodInfo.GetCurrentMethod.Name)
        End Try

        Return BuildFilterQuery
    End Function

    ''' <summary>
    ''' Executes the filter query to be displayed to the user.
    ''' </summary>
    ''' <param name="filterQuery">Gets the filter query.</param>
    ''' <returns>Returns true if the query is executed successfully.</returns>
    Private Function ExecuteFilterQuery(ByRef resultDataset As DataSet, ByVal filterQuery As String) As Boolean

        Dim connectionString As String
        Dim dataAdapter As OleDb.OleDbDataAdapter = Nothing
        Dim itemIndex As Integer
        Dim executionStatus As Boolean = False
        Dim ColumnCount As Long = 0

        Try

            If _sourceFilePath.Length > 0 Then

                Dim filteredReportDirectoryPath As String = Path.GetDirectoryName(_sourceFilePath)

                ' Uses the same connection form as HasData: the report's directory is the data
                ' source and the query names the file as the table.
                connectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & filteredReportDirectoryPath & "\" & ";Extended Properties='text;HDR=Yes'"

                If filteredReportDirectoryPath.Length > 0 And connectionString.Length > 0 Then

                    dataAdapter = New OleDb.OleDbDataAdapter(filterQuery, connectionString)

                    If Not dataAdapter Is Nothing Then

                        If Not resultDataset Is Nothing Then

                            ' The ByRef DataSet passed in is disposed and replaced, so afterwards
                            ' the caller's variable refers to the new instance.
                            resultDataset.Dispose()
                            resultDataset = New DataSet

                        Else
                            resultDataset = New DataSet
                        End If

                        ' The filled table is named FilterdResult, but everywhere else it is read
                        ' by index 0.
                        dataAdapter.Fill(resultDataset, "FilterdResult")

                        If Not resultDataset Is Nothing Then

                            If resultDataset.Tables.Count > 0 Then

                                ' Keeps only the two alias columns and the expected fields,
                                ' dropping extra columns from the right end; e.g. with 5 field
                                ' names, 7 columns are kept, so a 9-column result gives
                                ' ColumnCount 2 and removes index 8 and then index 7.
                                If resultDataset.Tables(0).Columns.Count > _listOfReferenceFileFieldNames.Count + 2 Then

                                    ColumnCount = resultDataset.Tables(0).Columns.Count - (_listOfReferenceFileFieldNames.Count + 2)

                                    Dim ColCount As Long = resultDataset.Tables(0).Columns.Count

                                    For itemIndex = 1 To ColumnCount

                                        resultDataset.Tables(0).Columns.RemoveAt(ColCount - itemIndex)
                                    Next

                                End If

                                ' True whenever a table came back, even one with no rows.
                                executionStatus = True
                            End If

                        End If

                    End If
                End If

            End If

        Catch ex As Exception
            executionStatus = False

            WriteToLog(ex.Message, MethodInfo.GetCurrentMethod.Name)
        Finally

            If Not dataAdapter Is Nothing Then

                dataAdapter.Dispose()
            End If
        End Try

        Return executionStatus

    End Function


    ''' <summary>
    ''' Bind the input datasource to the DataGridview to be displayed in the report window.
    ''' </summary>
    ''' <param name="resultTable">Contains the data in Datatable format.</param>
    Private Sub ApplyDataSourceToGridView(ByVal resultTable As DataTable)

        Try

            dgReportData.Visible = True
            dgReportData.Dock = DockStyle.None

            dgReportData.AutoGenerateColumns = True
            dgReportData.AllowUserToOrderColumns = True

            dgReportData.DataSource = resultTable

            dgReportData.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
            dgReportData.BorderStyle = BorderStyle.Fixed3D

            ' Users can't add, delete or edit rows; edits happen only from code, as when
            ' HighlightModifiedValues blanks DBNull cells.
            dgReportData.AllowUserToAddRows = False
            dgReportData.AllowUserToDeleteRows = False
            dgReportData.EditMode = DataGridViewEditMode.EditProgrammatically
            dgReportData.ColumnHeadersVisible = True
            dgReportData.BringToFront()
            dgReportData.ScrollBars = ScrollBars.Both

            dgReportData.Refresh()

        Catch ex As Exception
            WriteToLog(ex.Message, MethodInfo.GetCurrentMethod.Name)

        End Try
    End Sub

    Private Sub ReportWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' The form is disposed after closing, so each report needs a new ReportWindow.
        Dispose()
    End Sub

    Private Sub ReportWindow_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Keeps the grid and tab strip 5 pixels narrower than the form and ends the grid 25 pixels
        ' above the form's bottom edge.
        dgReportData.Height = Me.Height - dgReportData.Top - 25
        tabFilters.Width = Me.Width - 5
        dgReportData.Width = Me.Width - 5
    End Sub

    ''' <summary>
    ''' Writes the errors occurred to the error log file.
    ''' </summary>
    ''' <param name="errorMessage">Gets what goes wrong.</param>
    ''' <param name="methodName">Gets the method name</param>
    Private Sub WriteToLog(ByVal errorMessage As String, ByVal methodName As String)
        Dim dataToWrite As String
        Dim dataWriter As StreamWriter = Nothing

        Try

            ' Appends only to an existing log file; a missing file or any write error is silently
            ' dropped, so logging itself never raises.
            If File.Exists(_errorLogFilePath) Then

                dataWriter = File.AppendText(_errorLogFilePath)
                dataWriter.WriteLine()

                ' Each entry is a timestamp, two spaces, the class tag directly followed by the
                ' method name, two spaces and the quoted message; a blank line comes before each
                ' entry.
                dataToWrite = Now & "  " & "(Pelvera.ReportAnalyzer.ReportWindow)" & methodName & "  " & DblQuotes(errorMessage)

                dataWriter.Write(dataToWrite)
                dataWriter.WriteLine()

            End If

        Catch ex As Exception
        Finally
            If Not dataWriter Is Nothing Then

                dataWriter.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Adds double quotes around information in the error log.
    ''' </summary>
    ''' <param name="data">Gets the input to be formatted.</param>
    ''' <returns>Returns data with double quotes.</returns>
    Private Function DblQuotes(ByVal data As Object) As String
        ' Inner double quotes are not escaped; data must not be Nothing, because ToString is
        ' called on it.
        Return """" & data.ToString & """"
    End Function

    ''' <summary>
    ''' Highlights the modified values 
    ''' </summary>
    Private Function HighlightModifiedValues() As Boolean
        Dim highlightStatus As Boolean = False
        Dim columnIndex As Integer
        Try

            ' With no bound rows, nothing changes and the result is False.
            If dgReportData.Rows.Count > 0 Then

                For currentRowPosition As Long = 0 To dgReportData.Rows.Count - 1

                    ' Replaces DBNull with "" in text columns from column 2 on; the pairwise compare
                    ' below reads every cell as a string. Writing to bound cells also changes the
                    ' underlying DataTable.
                    For columnIndex = 2 To dgReportData.ColumnCount - 1

                        If IsDBNull(dgReportData.Rows(currentRowPosition).Cells(columnIndex).Value) AndAlso dgReportData.Columns(columnIndex).ValueType Is GetType(String) Then

                            dgReportData.Rows(currentRowPosition).Cells(columnIndex).Value = ""

                        End If
                    Next

                Next

                Dim rowColorChangeChecker As Boolean

                ' Rows are taken in pairs (0,1), (2,3) and so on, assuming each key occurs in
                ' exactly two adjacent rows; with 5 rows the pairs are rows 0–1 and 2–3, and row 4
                ' is left unstyled.
                For currentRowPosition As Long = 0 To dgReportData.Rows.Count - 2 Step 2

                    ' Columns 0 and 1 are never compared or coloured.
                    For columnIndex = 2 To dgReportData.ColumnCount - 1


                        ' Convert.ToString makes the comparison textual; each cell that differs is
                        ' turned red in both rows of the pair.
                        If Convert.ToString(dgReportData.Rows(currentRowPosition).Cells(columnIndex).Value) <> Convert.ToString(dgReportData.Rows(currentRowPosition + 1).Cells(columnIndex).Value) Then

                            dgReportData.Rows(currentRowPosition).Cells(columnIndex).Style.ForeColor = System.Drawing.Color.Red
                            dgReportData.Rows(currentRowPosition + 1).Cells(columnIndex).Style.ForeColor = System.Drawing.Color.Red

                        End If

                    Next

                    ' Pairs alternate background colours to show which rows belong together; the
                    ' flag starts False, so the first pair is white, the second light gray, and so
                    ' on.
                    If rowColorChangeChecker Then

                        dgReportData.Rows(currentRowPosition).DefaultCellStyle.BackColor = Color.LightGray
                        dgReportData.Rows(currentRowPosition + 1).DefaultCellStyle.BackColor = Color.LightGray
                        rowColorChangeChecker = False
                    Else
                        dgReportData.Rows(currentRowPosition).DefaultCellStyle.BackColor = Color.White
                        dgReportData.Rows(currentRowPosition + 1).DefaultCellStyle.BackColor = Color.White
                        rowColorChangeChecker = True
                    End If

                Next

                dgReportData.Refresh()

                highlightStatus = True
            End If

        Catch ex As Exception
            highlightStatus = False
            WriteToLog(ex.Message, MethodInfo.GetCurrentMethod.Name)

        Finally

            System.Windows.Forms.Cursor.Current = Cursors.Arrow
        End Try

        Return highlightStatus
    End Function

    ''' <summary>
    ''' Disables the sorting functions on non primary key columns
    ''' </summary>
    Private Sub EnableSortingOnPrimaryKeyColumns()

        Try

            ' Every column is first made unsortable; then only columns whose Name equals a key
            ' become sortable again, and column 0 is never re-enabled because the match loop
            ' starts at 1.
            For columnIndex As Integer = 0 To dgReportData.ColumnCount - 1

                dgReportData.Columns(columnIndex).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

            For columnIndex As Integer = 1 To dgReportData.ColumnCount - 1

                For primaryKeyIndex As Integer = 0 To _listOfPrimaryKeys.Length - 1

                    If Not _listOfPrimaryKeys(primaryKeyIndex) Is Nothing Then

                        If dgReportData.Columns(columnIndex).Name.ToString = _listOfPrimaryKeys(primaryKeyIndex).ToString Then

                            dgReportData.Columns(columnIndex).SortMode = DataGridViewColumnSortMode.Automatic
                        End If

                    End If

                Next

            Next

            dgReportData.Refresh()

        Catch ex As Exception

            WriteToLog(ex.Message, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the headers of the primary key columns
    ''' </summary>
    Private Sub HighlightPrimaryKeys()

        Try

            ' Appends ** to the header of each column from index 1 on whose Name matches a key;
            ' Exit For stops at the first match, so a repeated key adds it only once, but calling
            ' this again on the same columns adds another **.
            For columnIndex As Integer = 1 To dgReportData.ColumnCount - 1

                For primaryKeyIndex As Integer = 0 To _listOfPrimaryKeys.Length - 1

                    If Not _listOfPrimaryKeys(primaryKeyIndex) Is Nothing Then

                        If dgReportData.Columns(columnIndex).Name.ToString = _listOfPrimaryKeys(primaryKeyIndex).ToString Then

                            dgReportData.Columns(columnIndex).HeaderText = dgReportData.Columns(columnIndex).HeaderText & "**"
                            Exit For
                        End If

                    End If

                Next

            Next

        Catch ex As Exception

            WriteToLog(ex.Message, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Enables sorting on all columns
    ''' </summary>
    Private Sub EnableSortingOnAllColumns()

        Try

            ' Undoes the key-only restriction set for the modified tab.
            For columnIndex As Integer = 0 To dgReportData.ColumnCount - 1

                dgReportData.Columns(columnIndex).SortMode = DataGridViewColumnSortMode.Automatic
            Next

        Catch ex As Exception

            WriteToLog(ex.Message, MethodInfo.GetCurrentMethod.Name)
        End Try
    End Sub

    Private Sub dgReportData_Sorted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgReportData.Sorted

        ' A user sort reorders the rows, so on the modified tab the pair colouring is recomputed
        ' for the new order.
        If tabFilters.SelectedIndex = 2 Then

            HighlightModifiedValues()
        End If

    End Sub
End Class
