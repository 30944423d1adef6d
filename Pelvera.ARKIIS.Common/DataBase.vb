' Runs SQL against Access .mdb files through OLE DB and either loads the results into WinForms
' controls (DataGridView, ComboBox, ListBox, ToolStripComboBox) or hands back single values. Every
' method follows the same sequence: build a file path under the application startup folder, call
' OpenConnection, run the query with an OleDbDataAdapter Fill, a data reader or ExecuteScalar,
' copy the rows out, and in Finally call CloseConnection and dispose the adapter and DataSet.
' Errors are written to ErrorLog and swallowed, so callers learn of a failure only from an empty
' or default result or the isExecuted flag. NumberOfRecords alone uses the shared ISPowerExport
' and IsComparisonReports switches to read from another folder.
Imports System.Data.OleDb

Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Shared
Imports Pelvera.ARKIIS.Common.BusinessLogicLayer

Partial Public Class DataBase
    Implements IDisposable

#Region " Class Level Variable Declaration "

    ''' <summary>
    ''' The grid and combo readers set these two fields to the query and database name they were
    ''' given. They are set before any connection is opened, so they keep the latest request even
    ''' when that request fails or returns nothing.
    ''' </summary>
    Public _currentQuery As String
    Public _currentMDB As String
    Public _serverName As String
    Public IsChildformSelected As Boolean
    Public IsCanceledforAdvancedFilter As Boolean

    ''' <summary>
    ''' Database file names, each relative to the startup folder. NumberOfRecords compares against
    ''' the global database name as a literal string rather than through _globalDatabase, so a
    ''' change to one of them has to be made in the other too.
    ''' </summary>
    Private _webSiteMDBName As String = "WebSiteData.mdb"
    Private _DotNetMDBName As String = "WebSiteDotNetData.mdb"
    Private _webSiteVirDirMDBName As String = "WebSiteVirDirData.mdb"
    Private _appPoolMDBName As String = "AppPoolDataDB.mdb"
    Private _applicationMDBName As String = "ApplicationWebSiteData.mdb"
    Private _applicationDotNetMDBName As String = "ApplicationDotNetData.mdb"
    Private _globalDatabase As String = "IISGlobalDatabase.mdb"
    Private _filterDatabase As String = "SavedFilters.src"
    ''' <summary>
    ''' The trailing backslash is trimmed so that appending "\" and a file name gives exactly one
    ''' separator: "C:\App\" becomes "C:\App", then "C:\App\WebSiteData.mdb". The methods below
    ''' rebuild this same path on every call instead of reading this field.
    ''' </summary>
    Private _applicationPath As String = Product.GetApplicationStartupPath.TrimEnd("\"c)
    ''' <summary>
    ''' While ISPowerExport is True, NumberOfRecords opens every database except the global one from
    ''' PowerExportPath. This flag is checked before IsComparisonReports, so it wins when both are
    ''' set. Neither path is trimmed, so a trailing backslash yields a doubled separator.
    ''' </summary>
    Public PowerExportPath As String = String.Empty
    Public ISPowerExport As Boolean = False
    Public ComparisonReportsPath As String = String.Empty
    Public IsComparisonReports As Boolean = False
#End Region

    Public FilterSelectCase As String = ""

#Region "Class level 1.1"

    Private Const SELECT_ITEM As String = "---Select Field---"
    Private Const SELECT_OPERATOR As String = "---Select Operator---"
    Private Const INVALID_DATA_TYPE As Int16 = -1

#End Region

#Region " Class Level Constants 1.8 "

    ''' <summary>
    ''' Operator phrases stored as plain lowercase text, so a match against them is an exact string
    ''' comparison with these values.
    ''' </summary>
    Public Const FILTER_OPERATOR_STARTS_WITH As String = "starts with"
    Public Const FILTER_OPERATOR_ENDS_WITH As String = "ends with"
    Public Const FILTER_OPERATOR_DOES_NOT_START_WITH As String = "does not start with"
    Public Const FILTER_OPERATOR_DOES_NOT_END_WITH As String = "does not end with"
    Public Const FILTER_OPERATOR_CONTAINS As String = "contains"
    Public Const FILTER_OPERATOR_DOES_NOT_CONTAIN As String = "does not contain"

#End Region

#Region " Class Level Constants "

    Public Const FIELDNAME As Integer = 0
    Public Const OPERATORVALUE As Integer = 1
    Public Const FILTERCONDITION As Integer = 2

#End Region

#Region " Web Site Reports "

    Private _webSiteReports As String() = {"Site Index", "Server name"}

    Private _webSiteGeneralReports As String() = {"Site Index", "Server name", "Type", "IP Address", "TCP Port", "Host Header Name"}

    Private _virDirReports As String() = {"Server name", "Site Index", "Directory Name"}

    Private Const StandardReportType As String = "0"
    Private Const BuiltinReportType As String = "5"

    Public Const WEBSITESETTINGS As String = "Web Site Settings"
    Public Const ASPNETSETTINGS As String = "ASP.NET Settings"

#End Region

#Region " Method Level Private Variables New Implementation "

    Private _strQuery As String
    Private _MDBName As String
    Private _datagrid As DataGridView
    Private _headerWebsiteValue As String = String.Empty
    Private _headerProperties As String = String.Empty
#End Region

#Region "Constants"

    Private Const NODATA As String = "No data found"
    Private Const NOINCLUDEDDATA As String = "No Included data"
    Private Const NOEXCLUDEDDATA As String = "No Excluded data"
    Private Const NOMODIFIEDDATA As String = "No Modified data"
    Private Const ROWLIMIT As Integer = 10

#End Region

#Region " Advanced Filters "

    Public mFieldsCollection As Object
    Public FieldsList() As String

#End Region

#Region "ReadRecord - Read Record for Windows Module "

    ''' <summary>
    ''' To read the values from Access Database
    ''' </summary>
    ''' <param name="strQuery">SQL Statement to execute against the database</param>
    ''' <param name="DataGrid">Datagrid,All rows are data extracted from database will be populated in the Datagrid</param>
    ''' <param name="MDBName">Name of the MDB which has to be executed</param>
    ''' <param name="isDataSetNeed">True for Search Module for binding dataset to data grid</param>
    ''' <remarks></remarks>
    Public Overloads Sub ReadRecord(ByVal strQuery As String, ByVal DataGrid As DataGridView, ByVal MDBName As String, Optional ByVal isDataSetNeed As Boolean = False, Optional ByRef isExecuted As Boolean = False)

        ' DoEvents lets queued UI messages run before the synchronous Fill blocks the UI thread
        ' for the rest of the call.
        Application.DoEvents()

        Dim oOleDbDataReader As OleDbDataReader
        Dim objCommand As OleDbCommand
        Dim objMplicitLock As Object
        Dim oOle As OleDbConnection = Nothing
        Dim daDB As OleDbDataAdapter = Nothing
        Dim dsResult As DataSet = Nothing
        Dim strPath As String = String.Empty
        _currentQuery = strQuery
        _currentMDB = MDBName
        ' Always under the startup folder. Unlike NumberOfRecords, this ignores the power-export
        ' and comparison-report paths.
        strPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & MDBName

        ' This return comes before the Try, so Finally does not run. Nothing has been opened yet,
        ' and isExecuted keeps the caller's value.
        If DataGrid Is Nothing Then
            Exit Sub
        End If

        Try

            ' If the connection fails to open, nothing is bound and isExecuted is left as the
            ' caller passed it. ResizeGrid and Refresh still run against whatever the grid already
            ' shows.
            If OpenConnection(oOle, strPath) = True Then
                daDB = New OleDbDataAdapter(strQuery, oOle)
                dsResult = New DataSet
                objMplicitLock = New Object
                SyncLock objMplicitLock
                    Dim dtNode As DataTable = New DataTable

                    ' Fill builds "ResultTable" with the query's column names and types. Because
                    ' the DataSet is new, Tables(0) below is always this table.
                    daDB.Fill(dsResult, "ResultTable")
                    ' Painting of the grid is frozen while it is rebound. The freeze is lifted
                    ' with IntPtr.Zero after the empty-table handling, and the Catch block lifts
                    ' it too, so an exception cannot leave the window frozen.
                    UIManagement.LockWindowUpdate(DataGrid.Handle)
                    ' Nothing unbinds the grid; Mono's DataGridView refuses a string ("") as a data source.
                    DataGrid.DataSource = Nothing
                    DataGrid.DataSource = dsResult.Tables(0)

                    ' Set as soon as the binding succeeds, before the empty-result handling. An
                    ' empty result therefore still reports True unless a later step throws, which
                    ' the Catch turns back to False.
                    isExecuted = True
                    DataGrid.AllowUserToAddRows = False

                    ' A column's DataType can only be changed while the table holds no rows, so
                    ' the retype has to come before Rows.Add. Example: a query on "Site Index" and
                    ' "Server name" that returns 0 rows ends with one bound row holding the marker
                    ' in the first column and DBNull in the others.
                    If dsResult.Tables(0).Rows.Count = 0 Then
                        ' An empty table leaves the grid with no rows, so the "No data available"
                        ' marker gets a row of the (text) first column to itself: Mono's grid shows
                        ' no value in a new-row placeholder.
                        dsResult.Tables(0).Columns(0).DataType = GetType(String)
                        dsResult.Tables(0).Rows.Add("No data available")
                        ' Rows(0) exists only because the bound table now has the one marker row.
                        ' These styles apply to that row alone.
                        DataGrid.Rows(0).DefaultCellStyle.BackColor = Color.Wheat
                        DataGrid.Rows(0).DefaultCellStyle.SelectionForeColor = Color.Wheat
                        DataGrid.Rows(0).Cells(0).Value = "No data available"
                    End If

                    UIManagement.LockWindowUpdate(IntPtr.Zero)
                End SyncLock
            End If


            ' Runs after the paint lock is released. It runs whether or not the connection opened,
            ' but it is skipped when an exception jumps to Catch.
            ResizeGrid(DataGrid)
            DataGrid.Refresh()
        Catch ex As Exception
            ' The log entry includes the full query text. The exception goes no further, so
            ' isExecuted = False is the caller's only signal that the call failed.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "ReadRecord   Query? " & strQuery, ex.Message)
            isExecuted = False
            UIManagement.LockWindowUpdate(IntPtr.Zero)
        Finally
            CloseConnection(oOle)
            If daDB IsNot Nothing Then
                daDB.Dispose()
                daDB = Nothing
            End If
            If dsResult IsNot Nothing Then
                dsResult.Dispose()
                dsResult = Nothing
            End If
            objCommand = Nothing
            objMplicitLock = Nothing
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region "ReadRecord  Independent- Read Record for Windows Module "

    ''' <summary>
    ''' To read the values from Access Database
    ''' </summary>
    ''' <param name="strQuery">SQL Statement to execute against the database</param>
    ''' <param name="DataGrid">Datagrid,All rows are data extracted from database will be populated in the Datagrid</param>
    ''' <param name="MDBName">Name of the MDB which has to be executed</param>
    ''' <param name="isDataSetNeed">True for Search Module for binding dataset to data grid</param>
    ''' <remarks></remarks>
    Public Overloads Sub ReadRecordIndependent(ByVal strQuery As String, ByVal DataGrid As DataGridView, ByVal MDBName As String, Optional ByVal isDataSetNeed As Boolean = False, Optional ByVal isColumnAdded As Boolean = True, Optional ByVal isNewWebSites As Boolean = False)

        ' Unlike ReadRecord, this appends rows to whatever the grid already holds instead of
        ' rebinding it, so repeated calls add to what is there.
        Application.DoEvents()

        Dim oOleDbDataReader As OleDbDataReader
        Dim objCommand As OleDbCommand
        Dim strPath As String = String.Empty
        Dim oOle As OleDbConnection = Nothing
        Dim daDB As OleDbDataAdapter = Nothing
        Dim dsResult As DataSet = Nothing

        _currentQuery = strQuery
        _currentMDB = MDBName
        strPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & MDBName
        If DataGrid Is Nothing Then
            Exit Sub
        End If

        Try

            If OpenConnection(oOle, strPath) = True Then
                objCommand = New OleDbCommand(strQuery, oOle)

                oOleDbDataReader = objCommand.ExecuteReader()
                ' The number of fields the reader returns drives both the column creation and the
                ' per-cell copy loop below.
                Dim maxColumn As Int16 = oOleDbDataReader.FieldCount
                ' New rows go after the existing ones. Example: a grid with 3 rows gets the first
                ' record at index 3, the next at 4, and so on.
                Dim insertRow As Integer = DataGrid.RowCount()

                UIManagement.LockWindowUpdate(DataGrid.Handle)
                Cursor.Current = Cursors.WaitCursor
                ' With isColumnAdded True, one read-only column is added per reader field, named
                ' and headed by the field name. Reader field i is always written to grid column i,
                ' so a grid that already has columns must have them in the same order as the
                ' query's fields.
                If isColumnAdded = True Then
                    For colCount As Int16 = 0 To maxColumn - 1
                        DataGrid.Columns.Add(oOleDbDataReader.GetName(colCount), oOleDbDataReader.GetName(colCount))
                        DataGrid.Columns(colCount).ReadOnly = True
                    Next
                End If

                If oOleDbDataReader.HasRows = True Then
                    While oOleDbDataReader.Read()
                        Dim gridRow As New DataGridViewRow

                        ' A blank row is inserted first, then its cells are filled by column index
                        ' in the loop below.
                        DataGrid.Rows.InsertRange(insertRow, New DataGridViewRow() {gridRow})
                        For colCount As Int16 = 0 To maxColumn - 1
                            ' How each cell is read: a column headed "Last Scanned Date" through
                            ' GetDateTime, a Double field through GetDouble, and anything else
                            ' through GetString. A field of another type, or a DBNull value, makes
                            ' the Get call throw. Catch then ends the read, and the rows already
                            ' added stay in the grid.
                            If DataGrid.Columns(colCount).HeaderText = "Last Scanned Date" = True Then
                                DataGrid.Rows(insertRow).Cells(colCount).Value = oOleDbDataReader.GetDateTime(colCount)
                            Else
                                If oOleDbDataReader.GetFieldType(colCount).ToString = "System.Double" Then
                                    DataGrid.Rows(insertRow).Cells(colCount).Value = oOleDbDataReader.GetDouble(colCount)
                                Else
                                    DataGrid.Rows(insertRow).Cells(colCount).Value = oOleDbDataReader.GetString(colCount)
                                End If
                            End If
                            ' When isNewWebSites is True, every row this call adds gets red text;
                            ' rows that were already in the grid keep their style.
                            If isNewWebSites = True Then
                                DataGrid.Rows(insertRow).DefaultCellStyle.ForeColor = Color.Red
                            End If
                        Next
                        insertRow += 1
                    End While
                End If
                ' The paint lock is released here on the success path and in Catch on failure. A
                ' failed OpenConnection skips both the lock and this release.
                UIManagement.LockWindowUpdate(IntPtr.Zero)
            End If

            ResizeGrid(DataGrid)
            DataGrid.Refresh()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "ReadRecordIndependent   Query? " & strQuery, ex.Message)
            UIManagement.LockWindowUpdate(IntPtr.Zero)
        Finally
            CloseConnection(oOle)
            If daDB IsNot Nothing Then
                daDB.Dispose()
                daDB = Nothing
            End If
            If dsResult IsNot Nothing Then
                dsResult.Dispose()
                dsResult = Nothing
            End If
            objCommand = Nothing
            Cursor.Current = Cursors.Default
        End Try


    End Sub

#End Region

#Region "Returning FieldsName and TableName for Advanced FIlters and Any Expression"

    ''' <summary>
    ''' Returns the first column of the first row as text. It returns an empty string when there are
    ''' no rows, the connection fails, or the query throws. Example: rows ("A","x") and ("B","y")
    ''' give "A", and a DBNull cell gives "" through ToString.
    ''' </summary>
    Public Function GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(ByVal query As String, ByVal mdbName As String) As String
        Application.DoEvents()
        Dim oOle As OleDbConnection = Nothing
        Dim daDB As OleDbDataAdapter = Nothing
        Dim strPath As String = String.Empty
        Dim dsResult As DataSet = Nothing
        Dim fieldData As String = String.Empty
        Dim returnData As String = String.Empty
        Dim columnName As Object
        Dim rowInformation As Object

        strPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & mdbName

        Try
            returnData = String.Empty
            If OpenConnection(oOle, strPath) = True Then

                daDB = New OleDbDataAdapter(query, oOle)
                dsResult = New DataSet
                daDB.Fill(dsResult, "ResultTable")

                ' Both loops exit after their first pass, so only cell (0,0) is read.
                For Each rowInformation In dsResult.Tables(0).Rows
                    For Each columnName In dsResult.Tables(0).Columns
                        fieldData = rowInformation(columnName).ToString()
                        Exit For
                    Next
                    Exit For
                Next

                UIManagement.LockWindowUpdate(IntPtr.Zero)
            End If
            returnData = fieldData
            Return returnData
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            UIManagement.LockWindowUpdate(IntPtr.Zero)
            Return String.Empty
        Finally
            CloseConnection(oOle)
            If daDB IsNot Nothing Then
                daDB.Dispose()
                daDB = Nothing
            End If
            If dsResult IsNot Nothing Then
                dsResult.Dispose()
                dsResult = Nothing
            End If
        End Try
    End Function

#End Region

#Region "Returning Top Tab and Bottom Tab Name "

    ''' <summary>
    ''' Reads the first row's "Report Top Tab", "Report Bottom Tab" and "Report Fields" into the
    ''' ByRef arguments. It returns "top-bottom", or just the top name when the bottom is empty.
    ''' With no rows the arguments keep the caller's values and the result is "". If a column name
    ''' is missing, the exception can leave the arguments partly set.
    ''' </summary>
    Public Function GetTopTabBottomTabNameforStandardReports(ByVal query As String, ByVal mdbName As String, ByRef topTabName As String, ByRef bottomTabName As String, ByRef reportFields As String) As String
        Application.DoEvents()

        Dim oOle As OleDbConnection = Nothing
        Dim daDB As OleDbDataAdapter = Nothing
        Dim strPath As String = String.Empty
        Dim dsResult As DataSet = Nothing
        Dim fieldData As String = String.Empty
        Dim returnData As String = String.Empty
        Dim rowInformation As Object
        strPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & mdbName
        Try

            If OpenConnection(oOle, strPath) = True Then

                daDB = New OleDbDataAdapter(query, oOle)
                dsResult = New DataSet
                daDB.Fill(dsResult, "ResultTable")

                For Each rowInformation In dsResult.Tables(0).Rows
                    topTabName = rowInformation("Report Top Tab").ToString()
                    bottomTabName = rowInformation("Report Bottom Tab").ToString()
                    reportFields = rowInformation("Report Fields").ToString()
                    ' Example: top "Web Sites" with bottom "General" gives "Web Sites-General". A
                    ' DBNull bottom becomes "" through ToString, so the result is just "Web
                    ' Sites".
                    If bottomTabName <> String.Empty Then
                        fieldData = topTabName & "-" & bottomTabName
                    Else
                        fieldData = topTabName
                    End If
                    Exit For
                Next
                UIManagement.LockWindowUpdate(IntPtr.Zero)
            End If

            returnData = fieldData
            Return returnData

        Catch ex As Exception
            ' Failures from this function are logged under the label "ReadRecord", so log searches
            ' must use that name.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "ReadRecord", ex.Message)
            UIManagement.LockWindowUpdate(IntPtr.Zero)
            Return String.Empty
        Finally
            CloseConnection(oOle)
            If daDB IsNot Nothing Then
                daDB.Dispose()
                daDB = Nothing
            End If
            If dsResult IsNot Nothing Then
                dsResult.Dispose()
                dsResult = Nothing
            End If
        End Try
    End Function

#End Region

#Region " Read Advanced Filter "

    ''' <summary>
    ''' Common Function for loading the first column of each row into a combo box
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReadRecordForAdvancedFilter(ByVal strQuery As String, ByVal ComboBox As ComboBox, ByVal MDBName As String)

        Application.DoEvents()
        Dim oOleDbDataReader As OleDbDataReader
        Dim objCommand As OleDbCommand
        Dim objMplicitLock As Object
        Dim oOle As OleDbConnection = Nothing
        Dim daDB As OleDbDataAdapter = Nothing
        Dim dsResult As DataSet = Nothing
        Dim strPath As String = String.Empty
        Dim fieldName As Object
        Dim rowInformation As Object
        _currentQuery = strQuery
        _currentMDB = MDBName
        strPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & MDBName

        Try
            ' The combo box is cleared before the connection is tried, so a failed open or query
            ' leaves it empty rather than showing stale items.
            ComboBox.Items.Clear()
            ComboBox.Text = ""
            If OpenConnection(oOle, strPath) = True Then

                daDB = New OleDbDataAdapter(strQuery, oOle)
                dsResult = New DataSet
                daDB.Fill(dsResult, "ResultTable")

                ' Adds the raw first-column value of every row, with no ToString. DBNull values
                ' and duplicates become items just as they come back, in query order.
                For Each rowInformation In dsResult.Tables(0).Rows
                    For Each fieldName In dsResult.Tables(0).Columns
                        ComboBox.Items.Add(rowInformation(fieldName))
                        Exit For
                    Next
                Next

                UIManagement.LockWindowUpdate(IntPtr.Zero)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            UIManagement.LockWindowUpdate(IntPtr.Zero)
        Finally
            CloseConnection(oOle)
            If daDB IsNot Nothing Then
                daDB.Dispose()
                daDB = Nothing
            End If
            If dsResult IsNot Nothing Then
                dsResult.Dispose()
                dsResult = Nothing
            End If
        End Try
    End Sub

#End Region

#Region " Read Advanced Filter PowerExport "

    ''' <summary>
    ''' filterName ends up as the first column of the last row, because only the inner loop exits
    ''' early. Example: rows "A" then "B" give "B". With no rows, or a failed connection, filterName
    ''' keeps the caller's value.
    ''' </summary>
    Public Sub ReadRecordAdvancedFilterforPowerExport(ByVal strQuery As String, ByVal MDBName As String, ByRef filterName As String)

        Application.DoEvents()
        Dim oOleDbDataReader As OleDbDataReader
        Dim objCommand As OleDbCommand
        Dim objMplicitLock As Object
        Dim oOle As OleDbConnection = Nothing
        Dim daDB As OleDbDataAdapter = Nothing
        Dim dsResult As DataSet = Nothing
        Dim strPath As String = String.Empty
        Dim fieldName As Object
        Dim rowInformation As Object
        _currentQuery = strQuery
        _currentMDB = MDBName
        strPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & MDBName

        Try


            If OpenConnection(oOle, strPath) = True Then

                daDB = New OleDbDataAdapter(strQuery, oOle)
                dsResult = New DataSet
                daDB.Fill(dsResult, "ResultTable")

                For Each rowInformation In dsResult.Tables(0).Rows
                    For Each fieldName In dsResult.Tables(0).Columns
                        ' Assigning an Object to the String argument relies on late-bound
                        ' conversion. A DBNull value throws here, and the Catch logs it and leaves
                        ' filterName at its last assigned value.
                        filterName = rowInformation(fieldName)
                        Exit For
                    Next
                Next

                UIManagement.LockWindowUpdate(IntPtr.Zero)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            UIManagement.LockWindowUpdate(IntPtr.Zero)
        Finally
            CloseConnection(oOle)
            If daDB IsNot Nothing Then
                daDB.Dispose()
                daDB = Nothing
            End If
            If dsResult IsNot Nothing Then
                dsResult.Dispose()
                dsResult = Nothing
            End If
        End Try
    End Sub

#End Region

#Region " Number of Records "

    ''' <summary>
    ''' Count the number of rows in the Access table and global table
    ''' </summary>
    ''' <param name="Query">Contains the query which has to fired to get the number of rows present in a table</param>
    ''' <param name="MDBName">contains the name of the Access database</param>
    ''' <returns>The number of records returned by the query, or 0 if the query could not be executed</returns>
    ''' <remarks></remarks>
    Public Function NumberOfRecords(ByVal Query As String, ByVal MDBName As String) As Integer
        Dim objCommand As OleDbCommand
        Dim noOfRecords As Integer = 0
        Dim mdbPath As String = String.Empty
        Dim count, number As Integer
        Dim oOle As OleDbConnection = Nothing
        objCommand = Nothing
        count = 0
        noOfRecords = 0


        ' The global database always comes from the startup folder. Any other database comes from
        ' PowerExportPath first, then ComparisonReportsPath, then the startup folder. Example:
        ' ISPowerExport True, PowerExportPath "D:\Exp" and "WebSiteData.mdb" give
        ' "D:\Exp\WebSiteData.mdb".
        If MDBName = "IISGlobalDatabase.mdb" Then
            mdbPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & MDBName
        Else
            If ISPowerExport = True Then
                mdbPath = PowerExportPath & "\" & MDBName
            Else
                If IsComparisonReports = True Then
                    mdbPath = ComparisonReportsPath & "\" & MDBName
                Else
                    mdbPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & MDBName
                End If
            End If
        End If

        Try


            If OpenConnection(oOle, mdbPath) = True Then
                objCommand = New OleDbCommand(Query, oOle)
                ' ExecuteScalar returns the first column of the first row. With no rows it returns
                ' Nothing, which Convert.ToInt64 turns into 0, while a DBNull value makes the
                ' conversion throw and the Catch return 0. The query is expected to be a
                ' single-value statement such as a COUNT.
                count = Convert.ToInt64(objCommand.ExecuteScalar())

            End If
            ' A connection that fails to open also returns 0, the same value as an empty table.
            number = count
            Return number
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", System.Reflection.MethodBase.GetCurrentMethod().Name, "Query: " & Query & ex.Message)
            ' The Catch closes the connection and clears oOle, and Finally then calls
            ' CloseConnection again, this time with Nothing.
            CloseConnection(oOle)
            If Not objCommand Is Nothing Then
                objCommand = Nothing
            End If

            oOle = Nothing
            Return count
        Finally
            CloseConnection(oOle)
            If Not objCommand Is Nothing Then
                objCommand = Nothing
            End If
            oOle = Nothing
        End Try
    End Function

#End Region
#Region " Load Filter Conditions "

    ''' <summary>
    ''' Common Function for Loading the Filter Conditions
    ''' </summary>
    ''' <remarks></remarks>
    Public Function LoadFilterConditions(ByVal query As String, ByVal ListBox As ListBox, ByVal mdbName As String) As Boolean
        ' Fills the list with the text of each row's first column. Items.Clear runs only after
        ' Fill succeeds, so a failed connection or query leaves the previous items in place,
        ' unlike ReadRecordForAdvancedFilter, which clears first.
        Application.DoEvents()
        Dim oOle As OleDbConnection = Nothing
        Dim daDB As OleDbDataAdapter = Nothing
        Dim strPath As String = String.Empty
        Dim dsResult As DataSet = Nothing
        Dim columnName As Object = Nothing
        Dim rowInformation As Object = Nothing
        strPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & mdbName

        Try

            If OpenConnection(oOle, strPath) = True Then

                daDB = New OleDbDataAdapter(query, oOle)
                dsResult = New DataSet
                daDB.Fill(dsResult, "ResultTable")
                ListBox.Items.Clear()
                For Each rowInformation In dsResult.Tables(0).Rows
                    For Each columnName In dsResult.Tables(0).Columns
                        ' ToString turns a DBNull cell into an empty-string item rather than
                        ' skipping the row.
                        ListBox.Items.Add(rowInformation(columnName).ToString)
                        Exit For
                    Next
                Next
                UIManagement.LockWindowUpdate(IntPtr.Zero)

            End If

        Catch ex As Exception
            ' The label written to the log is spelled "LoadFilterCondtions", so log searches must
            ' use that spelling.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "LoadFilterCondtions", ex.Message)
            UIManagement.LockWindowUpdate(IntPtr.Zero)
        Finally
            CloseConnection(oOle)
            If daDB IsNot Nothing Then
                daDB.Dispose()
                daDB = Nothing
            End If
            If dsResult IsNot Nothing Then
                dsResult.Dispose()
                dsResult = Nothing
            End If
        End Try
    End Function

#End Region
#Region " Load Favorites Groups "

    ''' <summary>
    ''' Common Function for Loading the Favorites Groups
    ''' </summary>
    ''' <remarks></remarks>
    Public Function LoadFavoritesGroups(ByVal query As String, ByVal comboBox As ToolStripComboBox, ByVal mdbName As String) As Boolean
        ' Same flow as LoadFilterConditions, but for a toolbar combo box. The items are replaced
        ' only after Fill succeeds, and each row's first column is added as text, duplicates
        ' included.
        Application.DoEvents()
        Dim oOle As OleDbConnection = Nothing
        Dim daDB As OleDbDataAdapter = Nothing
        Dim strPath As String = String.Empty
        Dim dsResult As DataSet = Nothing
        Dim columnName As Object = Nothing
        Dim rowInformation As Object = Nothing
        strPath = Product.GetApplicationStartupPath.TrimEnd("\"c) & "\" & mdbName

        Try

            If OpenConnection(oOle, strPath) = True Then

                daDB = New OleDbDataAdapter(query, oOle)
                dsResult = New DataSet
                daDB.Fill(dsResult, "ResultTable")
                comboBox.Items.Clear()
                For Each rowInformation In dsResult.Tables(0).Rows
                    For Each columnName In dsResult.Tables(0).Columns
                        comboBox.Items.Add(rowInformation(columnName).ToString)
                        Exit For
                    Next
                Next
                UIManagement.LockWindowUpdate(IntPtr.Zero)

            End If

        Catch ex As Exception
            ' A failure here leaves the combo box with the items it had before the call, since it
            ' was not cleared.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "LoadFavoritesGroups", ex.Message)
            UIManagement.LockWindowUpdate(IntPtr.Zero)
        Finally
            CloseConnection(oOle)
            If daDB IsNot Nothing Then
                daDB.Dispose()
                daDB = Nothing
            End If
            If dsResult IsNot Nothing Then
                dsResult.Dispose()
                dsResult = Nothing
            End If
        End Try
    End Function

#End Region

End Class
