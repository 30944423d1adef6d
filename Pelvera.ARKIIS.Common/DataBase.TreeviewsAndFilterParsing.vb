Imports System.IO
Imports System.Data.OleDb
Imports System.Data
Imports Microsoft.Win32
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.Database.SqlData
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Text
Imports System.Math
Imports System.Reflection

Partial Public Class DataBase
    Implements IDisposable               'implements IDisposable to release the managed & unmanaged resources
#Region "   Variables Declaration "

#End Region

#Region "ResizeGrid"

    ''' <summary>
    ''' Allows to Resize the Grid Width
    ''' </summary>
    ''' <param name="DataGrid"></param>
    ''' <remarks></remarks>
    Public Sub ResizeGrid(ByVal DataGrid As DataGridView)

        Dim i As Integer                            'represents integer used in loop
        Dim iColWidth As Long                       'get the column width
        Dim myDataGrid As DataGrid = Nothing        'represents DataGrid
        Dim columnCount As Integer                  'get the column count of the Grid 

        Try
            ' Reading Columns.Count throws when DataGrid is Nothing; the Catch logs it and the
            ' grid is left untouched.
            columnCount = DataGrid.Columns.Count              'obtain the column count from DataGrid

            ' A grid with no columns returns early; otherwise the division below would give
            ' Infinity and CLng would throw.
            If columnCount = 0 Then                        'check column count
                Exit Sub
            End If

            ' The grid width less 20 pixels is shared evenly. For example, a 500-wide grid with 4
            ' columns gives (500 - 20) / 4 = 120. CLng rounds fractional shares to the nearest
            ' whole number, so 481 / 4 = 120.25 becomes 120.
            iColWidth = CLng((DataGrid.Width - 20) / columnCount)       'calculate column width for each column

            ' Each column is kept at least 90 wide, so with many columns the total can exceed the
            ' grid: 300 wide with 5 columns gives 56, raised to 90, for 450 in all.
            If iColWidth < 90 Then
                iColWidth = 90
            End If

            ' Every column gets the same width, overwriting any widths set earlier by the user or
            ' by code.
            For i = 0 To columnCount - 1
                DataGrid.Columns(i).Width = iColWidth

            Next
        Catch ex As Exception
            'Write the error details in the error log
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub
#End Region

#Region "GetWebSitesReportLevel"

''' <summary>
''' Gets the report level from WebSites Form
''' </summary>
''' <param name="activeForm"></param>
''' <returns></returns>
''' <remarks></remarks>
Public Function GetWebSitesReportLevel(ByVal activeForm As Object) As String

    ' Stays empty when the form reports none of the three levels.
    Dim reportLevel As String = String.Empty
    Try

        'checks if Level is specified 'Server Level' or 'Directory Level' or 'Site Level'
        If Not (CType(activeForm, IWebSitesInfo).isWebsitesServerLevel) Then

            ' Only reached when the server flag is false, so server level wins over the other
            ' flags. Site level is tested before directory level, so a form flagging both yields
            ' Site Level.
            If (CType(activeForm, IWebSitesInfo).isSitesLevel) Then
                reportLevel = "Site Level"                   'specified as Site Level

            ElseIf (CType(activeForm, IWebSitesInfo).isDirectoryLevel) Then
                reportLevel = "Directory Level"              'specified as Directory Level
            End If
        Else
            reportLevel = "Server Level"                     'specified as Server Level
        End If
        Return reportLevel                                   'returns the Report level
    Catch ex As Exception
        ' Reached when activeForm does not implement IWebSitesInfo (the CType throws) or is
        ' Nothing (the member access throws). Callers then see an empty string, the same as the
        ' no-level result, and nothing is logged here.
        reportLevel = ""
        Return reportLevel
    End Try
End Function

#End Region

#Region "GetAppPoolReportLevel"

''' <summary>
''' Gets the report level from AppPools Form
''' </summary>
''' <param name="activeForm"></param>
''' <returns></returns>
''' <remarks></remarks>
Public Function GetAppPoolReportLevel(ByVal activeForm As Object) As String
    ' Left empty when neither app-pool flag is set.
    Dim reportLevel As String = String.Empty
    Try

        'checks the level specified is 'Server Level' or 'AppPool Level'
        If Not (CType(activeForm, IAppPoolsInfo).isAppServerLevel) Then
            ' Only consulted when the server flag is false, so AppPool Server Level wins whenever
            ' both flags are true.
            If (CType(activeForm, IAppPoolsInfo).isAppPoolLevel) Then
                reportLevel = "AppPool Level"          'specified as AppPool Level
            End If
        Else
            reportLevel = "AppPool Server Level"       'specified as AppPool Server Level
        End If

        Return reportLevel                             'returns level specified.
    Catch ex As Exception
        ' A failed cast or a Nothing form lands here and yields an empty string, which matches the
        ' no-level result, so callers cannot tell the two apart.
        reportLevel = ""                                'if error occurs, then assign empty string to reportLevel
        Return reportLevel
    End Try
End Function

#End Region

#Region "GetFullPath"

''' <summary>
''' Gets the selected path
''' </summary>
''' <param name="activeForm">represents the form information</param>
''' <param name="isWebsitesForm">boolean value represents current form information</param>
''' <returns>returns the current full path selected</returns>
''' <remarks>returns the path selected</remarks>
Public Function GetFullPath(ByVal activeForm As Object, ByVal isWebsitesForm As Boolean) As String

    Dim currentPath As String = String.Empty       'represents the current path selected
    Try

        'get the current path selected as per isWebsitesForm boolean 
        'if From WebSites Form, The path get from selectedNodePath of WebSites Form
        'if From AppPools Form, The path get from selectedNodePath of AppPools Form
        If isWebsitesForm Then   'check formname is Websites
            ' isWebsitesForm must agree with the interface the form implements; a mismatch makes
            ' the cast throw and the method returns an empty string.
            currentPath = CType(activeForm, IWebSitesInfo).selectedNodePath
        Else
            currentPath = CType(activeForm, IAppPoolsInfo).selectedNodePath
        End If
        ' The property value is returned as it stands, so if selectedNodePath is Nothing the
        ' caller gets Nothing, not an empty string.
        Return currentPath          'assign full path
    Catch ex As Exception
        currentPath = ""                                   'if error ocurrs ,then assign empty string to currentPath
        Return currentPath
    End Try
End Function

#End Region

#Region "Generic LoadTreeview function for Local,Global,Favorites"

    ''' <summary>
    ''' Adds each non-blank first-column value of query as a checked server child of tvwCommon,
    ''' reading from mdbName under the application path. Servers already present are only
    ''' re-checked, so repeated calls do not duplicate nodes.
    ''' </summary>
    Public Function LoadServersonlyTreeview(ByVal query As String, ByVal mdbName As String, ByVal tvwCommon As TreeNode, Optional ByVal isParentChecked As Boolean = False)

        Dim myReportCommand As OleDbCommand = Nothing
        Dim drReader As OleDbDataReader = Nothing
        Dim result As Object = Nothing
        Dim serverName As String = String.Empty
        Dim newlyAddedNode As TreeNode = Nothing
        Try

            '----------------< To Get the Servers from the database >--------------------'

            If OpenConnection(result, _applicationPath & "\" & mdbName) Then

                ' result holds whatever connection OpenConnection produced; when OpenConnection
                ' returns False, nothing is read and the tree is left as it was.
                myReportCommand = New OleDbCommand(query, result)
                drReader = myReportCommand.ExecuteReader()

                If drReader.HasRows Then
                    While drReader.Read()
                        ' GetString requires the first column to be text. A DBNull or non-string
                        ' value throws, which ends the loop and leaves the nodes added so far in
                        ' place.
                        If Not drReader.GetString(0).Trim = String.Empty Then
                            serverName = drReader.GetString(0).Trim
                            ' The node key is the trimmed name and its text is the upper-case
                            ' form. TreeNodeCollection key lookups ignore case, so checking and
                            ' indexing by UCase finds a node added under any casing; for example,
                            ' a key of 'web01' is found by 'WEB01'.
                            If Not tvwCommon.Nodes.ContainsKey(UCase(serverName)) Then
                                newlyAddedNode = tvwCommon.Nodes.Add(serverName, UCase(serverName), "Server", "Server")
                                ' New and existing server nodes alike end up checked; nothing in
                                ' this method unchecks a node.
                                newlyAddedNode.Checked = True
                            Else
                                tvwCommon.Nodes(UCase(serverName)).Checked = True
                            End If
                        End If
                    End While
                End If
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            ' The reader is closed before the connection. It is Nothing when the connection failed
            ' to open or ExecuteReader threw.
            If drReader IsNot Nothing Then drReader.Close()
            Call CloseConnection(result)
            result = Nothing
            myReportCommand = Nothing
            drReader = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Marks commonNode checked once every direct child is checked. If any child is unchecked, the
    ''' parent is left as it was rather than cleared. A node with no children gets checked, because
    ''' the loop finds nothing unchecked.
    ''' </summary>
    Public Sub CheckParentNodeChecked(ByVal commonNode As TreeNode)
        Dim isUnChecked As Boolean = False
        Try
            ' The loop visits every child even after an unchecked one is found, and it looks only
            ' one level down.
            For Each viewNode As TreeNode In commonNode.Nodes
                If viewNode.Checked = False Then
                    isUnChecked = True
                End If
            Next

            If isUnChecked = False Then
                commonNode.Checked = True

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

#Region "Load Server from GlobalDatabase"
    ''' <summary>
    ''' loads the servers from tblServerList, or the rows of the optional query, in the Global Database
    ''' </summary>
    ''' <param name="isFromGlobal"></param>
    ''' <param name="optionalQuery"></param>
    ''' <returns>returns the comma separated servers loaded from the Global Database</returns>
    ''' <remarks>Always loads from the Global Database</remarks>
    Public Function LoadServers(Optional ByVal isFromGlobal As Boolean = False, _
                                Optional ByVal optionalQuery As String = "") As String
        Dim commandObject As OleDbCommand = Nothing        'represents oledb command object
        Dim queryTemp As String                            'to store the query sent by developer E.g. tblserverlist.
        Dim myReader As OleDbDataReader = Nothing          'represents oledb datareader
        Dim sConnectionstring As String                    'to store the connection string
        Dim globalDatabase As String                       'contains the global database path
        Dim globalConn As OleDbConnection = Nothing        'represents the oledb conection object
        Dim daReportAdapter As OleDbDataAdapter = Nothing  'represents oledb data adapter
        Dim objDs As New DataSet()                         'represents dataSet object                   
        Dim returnServers As String                        'represents the returning component, comma separated.
        Dim rowData As DataRow = Nothing                   'represents the dataRow object
        Dim columnData As DataColumn = Nothing             'represents the data Column 
        Dim filterQuery As String
        Dim tblNameQuery As String
        Dim result As String
        Dim SqlQuery As String                            ' Sql query to get the servers from the global database.

        Try
            filterQuery = String.Empty                     'Intialize the value as empty srting
            tblNameQuery = String.Empty
            globalDatabase = String.Empty
            result = ""
            ' Both branches open the same IISGlobalDatabase.mdb beside the startup path. The flag
            ' only chooses between the caller's optionalQuery and a full read of tblServerList.
            If isFromGlobal Then                           'checks isfromGlobal
                SqlQuery = optionalQuery
                ' TrimEnd strips a trailing backslash from the startup path, so the join always
                ' yields exactly one separator before the file name whether or not the path ended
                ' in one.
                globalDatabase = Product.GetApplicationStartupPath().TrimEnd(New Char() {"\"c}) & "\IISGlobalDatabase.mdb"  'to get the Global database path.
            Else
                SqlQuery = "select * from tblServerList"   'Sql query to get the servers from the global database.
                globalDatabase = Product.GetApplicationStartupPath().TrimEnd(New Char() {"\"c}) & "\IISGlobalDatabase.mdb"  'to get the Global database path.
            End If

            ' When the connection does not open, nothing is filled and the method returns an empty
            ' string.
            If OpenConnection(globalConn, globalDatabase) Then                      'Open the Connection.
                commandObject = New OleDbCommand(SqlQuery, globalConn)                                                    'To get the reader object.
                daReportAdapter = New OleDbDataAdapter(commandObject)
                ' Fill loads every row of the query into memory before the loop runs, and only the
                ' first table of the DataSet is read.
                daReportAdapter.Fill(objDs)

                ' Every cell of every row is appended, row by row and then column by column, so
                ' rows (A, 1) and (B, 2) give 'A,1,B,2'. With select *, all columns of
                ' tblServerList are included, not just the server name.
                For Each rowData In objDs.Tables(0).Rows                 'Iterate all the rows in the Table.
                    For Each columnData In objDs.Tables(0).Columns        'to iterate all the column in the table.
                        ' The first-item test checks the length of the text built so far, so
                        ' leading empty cells vanish: cells '', 'B', 'C' give 'B,C'. An empty cell
                        ' after the first value leaves two commas together: 'B', '', 'C' gives
                        ' 'B,,C'.
                        If Len(filterQuery) = 0 Then                     'Check the lenth of the query.
                            filterQuery = rowData(columnData)            'Assign to the variable.
                        Else
                            filterQuery += "," & rowData(columnData)      'Assign to the variable with comma separater value.
                        End If
                    Next
                Next

            End If

            ' An empty join and a failed connection both come back as an empty string.
            If Len(filterQuery) <> 0 Then
                result = filterQuery
            End If
            Return result

        Catch ex As Exception
            ' Any error, including a bad query, is logged and turned into an empty string, the
            ' same value as no rows.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod.Name, ex.Message)
            result = ""
            Return result
        Finally
            ' The connection is closed on every path, success or error.
            Call CloseConnection(globalConn)                                       'CloseConnection function to close the connection.
            commandObject = Nothing                                              'Free the variables.
            daReportAdapter = Nothing
            objDs = Nothing
            rowData = Nothing
            columnData = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fills the favorites tree from the global database in a mode chosen by the flags, with group
    ''' level winning if both are true. At group level, each row's first column becomes a server
    ''' node under the group keyed by groupOrServerName. At server level, each row becomes a website
    ''' node, with its path in Tag, under server groupOrServerName inside group groupNameSelected.
    ''' With both flags false, rows are read but nothing is added.
    ''' </summary>
    Public Function LoadFavoriteServers(ByVal query As String, ByVal groupOrServerName As String, _
                                     ByVal tvwFavorites As TreeView, _
                                       ByVal isGroupLevel As Boolean, ByVal isServerLevel As Boolean, _
                                       Optional ByVal groupNameSelected As String = "") As String
        Dim favCmd As OleDbCommand = Nothing
        Dim globalDBPath As String = String.Empty
        Dim globalConn As OleDbConnection = Nothing
        Dim drReader As OleDbDataReader = Nothing
        Dim serverName As String
        Dim newlyAddedNode As TreeNode = Nothing
        Dim websiteName As String = String.Empty
        Dim websitePath As String = String.Empty
        Dim returnServers As String = ""
        Try
            ' The database file name comes from the _globalDatabase field, joined to the startup
            ' path with a single backslash.
            globalDBPath = Product.GetApplicationStartupPath().TrimEnd(New Char() {"\"c}) & "\" & _globalDatabase

            If OpenConnection(globalConn, globalDBPath) Then
                favCmd = New OleDbCommand(query, globalConn)
                drReader = favCmd.ExecuteReader()

                ' With no rows, nothing is added and the existing 'Loading' child under the parent
                ' stays in place.
                If drReader.HasRows Then
                    While drReader.Read()
                        If isGroupLevel Then

                            serverName = drReader.GetString(0)
                            ' Nodes(key) returns Nothing when no group has that key, so the Add
                            ' call throws and the error is logged. The new node's key and text are
                            ' the raw column value, without trimming.
                            newlyAddedNode = tvwFavorites.Nodes(groupOrServerName).Nodes.Add(serverName, _
                                                                                             serverName, _
                                                                                             "Server", "Server")
                            ' Each server gets a 'Loading' child, so it can be expanded before its
                            ' websites are loaded.
                            newlyAddedNode.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                        ElseIf isServerLevel Then
                            ' Server level needs the query to return the website name and its path
                            ' as its first two text columns.
                            websiteName = drReader.GetString(0)
                            websitePath = drReader.GetString(1)
                            newlyAddedNode = tvwFavorites.Nodes(groupNameSelected).Nodes(groupOrServerName).Nodes.Add _
                                                (websiteName, websiteName, "WebSite", "WebSite")
                            newlyAddedNode.Tag = websitePath
                        End If
                    End While
                    ' After the rows are added, the node shown directly below the parent is
                    ' removed. NextVisibleNode follows display order, so this expects the parent
                    ' to be expanded with its 'Loading' placeholder as its first child. When
                    ' NextVisibleNode is Nothing, the call throws and the error is logged.
                    If isGroupLevel Then
                        tvwFavorites.Nodes(groupOrServerName).NextVisibleNode.Remove()
                    Else
                        tvwFavorites.Nodes(groupNameSelected).Nodes(groupOrServerName).NextVisibleNode.Remove()
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod.Name, ex.Message)
            returnServers = ""
        Finally
            ' The connection is closed on every path, including after an error in the loop.
            Call CloseConnection(globalConn)
            favCmd = Nothing
            drReader = Nothing
        End Try
        Return returnServers
    End Function

    ''' <summary>
    ''' Adds one child of nodetoAdd for each non-blank first-column value read from mdbName under
    ''' the application path. With isnotTreeNode, each child gets imageKey and its own 'Loading'
    ''' placeholder. Otherwise each child gets imageKey images or none, per isImageNeed, and takes a
    ''' non-blank second column as its Tag.
    ''' </summary>
    Public Function LoadServersorWebSitesforTreeview(ByVal query As String, ByVal tvwCommon As TreeView, _
                                                 ByVal nodetoAdd As TreeNode, ByVal mdbName As String, _
                                                 ByVal isImageNeed As Boolean, Optional ByVal imageKey As String = "", _
                                                 Optional ByVal isnotTreeNode As Boolean = False, _
                                                 Optional ByVal isServerNode As Boolean = False)

        Dim myReportCommand As New OleDbCommand
        Dim drReader As OleDbDataReader
        Dim result As Object = Nothing
        Dim nodeAdded As TreeNode = Nothing
        Dim newNode As TreeNode = Nothing

        Try

            'Open the db connection.
            If OpenConnection(result, _applicationPath & "\" & mdbName) Then
                ' result is typed Object, so assigning it to Connection uses late binding to the
                ' connection that OpenConnection stored there.
                myReportCommand.Connection = result

                myReportCommand.CommandText = query
                drReader = myReportCommand.ExecuteReader()
                If drReader.HasRows Then
                    While drReader.Read()
                        ' Rows whose first column is blank or only whitespace are skipped; the
                        ' trimmed value serves as both key and text of the new node.
                        If Not drReader.GetString(0).Trim = String.Empty Then
                            If isnotTreeNode Then
                                ' TreeNodeCollection accepts duplicate keys, so running the same
                                ' query twice adds the same names again.
                                nodeAdded = nodetoAdd.Nodes.Add(drReader.GetString(0).Trim(), _
                                                                      drReader.GetString(0).Trim(), imageKey, imageKey)
                                nodeAdded.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                            Else
                                If isImageNeed Then
                                    newNode = nodetoAdd.Nodes.Add(drReader.GetString(0).Trim(), _
                                                                 drReader.GetString(0).Trim(), imageKey, _
                                                                 imageKey)
                                    ' In the non-placeholder shapes the query must return at least
                                    ' two text columns, because column 1 is read for every added
                                    ' row. A missing or DBNull second column throws and stops the
                                    ' load.
                                    If Not drReader.GetString(1).Trim = String.Empty Then
                                        newNode.Tag = drReader.GetString(1).Trim
                                    End If
                                Else

                                    newNode = nodetoAdd.Nodes.Add(drReader.GetString(0).Trim(), _
                                                                 drReader.GetString(0).Trim())
                                    If Not drReader.GetString(1).Trim = String.Empty Then
                                        newNode.Tag = drReader.GetString(1).Trim
                                    End If
                                End If
                            End If
                        End If
                    End While
                    ' The placeholder is removed only for plain website-style loads; for server
                    ' nodes or placeholder-bearing children, nodetoAdd keeps its first visible
                    ' child. Removal takes nodetoAdd.NextVisibleNode, so nodetoAdd must be
                    ' expanded with its 'Loading' child first.
                    If (Not isServerNode) AndAlso (Not isnotTreeNode) Then
                        nodetoAdd.NextVisibleNode.Remove()

                    End If

                End If
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            ' The connection is closed on every path, including after a read that threw.
            Call CloseConnection(result)
            drReader = Nothing
            myReportCommand = Nothing
            result = Nothing
            nodeAdded = Nothing

        End Try
    End Function

#End Region

#End Region
#Region "IsNumeric"

    ''' <summary>
    ''' Validates the FieldNAme is numeric value or not
    ''' </summary>
    ''' <param name="FieldName"></param>
    ''' <returns>boolean value returns</returns>
    ''' <remarks></remarks>
    Public Function IsNumeric(ByVal FieldName As String) As Boolean

        Dim isColumnnumeric As Boolean                                      'to deteremine the condition true/false
        Dim FieldList() As String                                           'represents the fieldList
        Try
            ' This member has the same name as the Visual Basic IsNumeric function, so an
            ' unqualified IsNumeric call inside this class reaches this label test rather than a
            ' check of the value's digits.
            isColumnnumeric = False                                          'intializationa as false

            '--------------------------------< Field List Array >---------------------------------------'
            FieldList = New String(29) {"Maximum Concurrent Connections", _
                                            "Maximum Sessions", _
                                            "Maximum Disk Cached Files", _
                                            "Maximum Memory Cached Files", _
                                            "Maximum Script Engines Cached", _
                                            "Maximum Requesting Entity Body Limit", _
                                            "Maximum cached response size (in bytes)", _
                                            "Cache size limit (in MB)", _
                                            "Response Buffer Limit", _
                                            "Maximum Generated File Size", _
                                            "Maximum Size Of Batch", _
                                            "Number of Recompiles", _
                                            "Maximum Page State Field Length", _
                                            "Queue Length", _
                                            "Limit", _
                                            "Processor Affinity Mask", _
                                            "Maximum Worker Processes", _
                                            "Maximum Failures", _
                                            "Request Limit", _
                                            "Limit Interval (minutes)", _
                                            "Idle Time-out (minutes)", _
                                            "Ping Maximum Response Time (seconds)", _
                                            "Ping Period (seconds)", _
                                            "Shutdown Time Limit (seconds)", _
                                            "Startup Time Limit (seconds)", _
                                            "Failure Interval (minutes)", _
                                            "Regular Time Interval (minutes)", _
                                            "Connection Timeout (seconds)", _
                                            "Time-out (in seconds)", _
                                            "Cookie Time-out (in minutes)"}
            '---------------------------------------------------------------------------------------------------'

            For Each value As String In FieldList             'Loop through the Fieldlist.
                ' The whole label must equal FieldName; a partial match does not count, so 'Limit'
                ' matches only the label 'Limit', not 'Request Limit'. The list holds 30 labels
                ' sized by New String(29), so adding a label means raising that bound too, or the
                ' initializer will not compile.
                If value = FieldName Then                            'Check if both match, if match change the value.
                    isColumnnumeric = True
                    Exit For
                End If
            Next
            ' A FieldName of Nothing equals none of the non-empty labels, so the result is False.
            Return isColumnnumeric
        Catch ex As Exception
            ' After a logged error the function ends without Return and yields False, the Boolean
            ' default.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function
#End Region

#Region "ParseFilterQuery"

    ''' <summary>
    ''' Parses the filter query to be used in DBQuery class
    ''' </summary>
    ''' <param name="strFilterValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ParseFilterQuery(ByVal strFilterValue As String) As String
        Dim strResult As String
        Dim Afilters() As String
        Dim intLeftPos As Integer
        Dim intRightPos As Integer
        Dim intFilterIndex As Integer
        Dim intPos As Integer
        Dim strFilterString As String
        Dim strFieldValue As String
        Dim strFieldName As String
        Dim strConditionChecker As String
        Dim strConditionBefore As String
        Dim strFilterCondition As String
        Dim strFilterType As String
        Dim strConditionRest As String


        Try
            strFilterCondition = String.Empty
            ' An 'AND ' or 'OR ' prefix is recognised only at the very start of the text and kept
            ' aside, to be put back in front of the rebuilt clause. An 'AND ' further along is
            ' ignored. For example, "AND [Name] starts with 'abc'" sets the prefix to 'AND '.
            intPos = InStr(strFilterValue, "AND ")
            If intPos = 1 Then
                strConditionBefore = "AND "
            Else
                intPos = InStr(strFilterValue, "OR ")
                If intPos = 1 Then
                    strConditionBefore = "OR "
                Else
                    intPos = 0
                    strConditionBefore = ""
                End If
            End If

            If intPos = 0 Then
                strFilterString = strFilterValue
            Else
                ' Drops the prefix: for "AND [Name] starts with ...", Mid starts at 1 + 4 = 5,
                ' leaving "[Name] starts with ...".
                strFilterString = Mid(strFilterValue, intPos + Len(strConditionBefore))
            End If
            ' A missing '[' makes intLeftPos 0, and Mid with a start of 0 throws, so the method
            ' returns an empty string.
            intLeftPos = InStr(strFilterString, "[")
            intRightPos = InStr(strFilterString, "]")
            ' The third argument of Mid is a length, and the position of ']' is passed for it, so
            ' the slice is exactly the bracketed name only when '[' is the first character. For
            ' '[Name] ...', left is 1 and right is 6, giving Mid(…, 1, 6) = '[Name]', brackets
            ' kept for the output.
            strFieldName = Mid(strFilterString, intLeftPos, intRightPos)
            strFieldValue = strFieldName
            ' The bracket-free name held here is overwritten in every LIKE branch below and never
            ' reaches the output.
            strFieldValue = Replace(strFieldName, "[", "")
            strFieldValue = Replace(strFieldValue, "]", "")

            ' Everything after ']' is the operator and the quoted value, for example " starts with
            ' 'abc'".
            strConditionRest = Mid(strFilterString, intRightPos + 1)

            ' Operators include their surrounding spaces, which keeps ' > ' from matching inside '
            ' >= ' and ' starts with ' from matching inside ' does not start with '.
            Afilters = New String(11) {" > ", _
                                            " >= ", _
                                            " < ", _
                                            " <= ", _
                                            " = ", _
                                            " <> ", _
                                            " starts with ", _
                                            " ends with ", _
                                            " does not start with ", _
                                            " does not end with ", _
                                            " contains ", _
                                            " does not contain "}

            ' The first operator in list order found anywhere in the remaining text wins, even
            ' inside the value. So "[Name] contains 'a > b'" matches ' > ', and the clause goes to
            ' Case Else and comes back unchanged.
            For intFilterIndex = LBound(Afilters) To UBound(Afilters)
                strFilterCondition = Afilters(intFilterIndex)
                intPos = InStr(strConditionRest, strFilterCondition)
                If intPos Then
                    Exit For
                End If
            Next

            If intPos = 0 Then
                strConditionChecker = Mid(strConditionRest, 1)
            Else
                ' Skips past the operator to the quoted value: in " starts with 'abc'" the
                ' operator sits at 1 with length 13, so Mid from 14 gives 'abc' with its quotes.
                strConditionChecker = Mid(strConditionRest, intPos + Len(strFilterCondition))
            End If


            strConditionRest = strConditionChecker

            strFilterType = ""

            ' Comparison operators (>, >=, <, <=, =, <>) have no case here and pass through
            ' unchanged. The six text operators become LIKE or NOT LIKE, with % wildcards placed
            ' at the start, the end or both ends of the value.
            Select Case strFilterCondition
                Case " starts with "
                    strFilterCondition = " LIKE "
                    ' Strips the first and last characters, expected to be the quotes, so 'abc' in
                    ' quotes becomes abc. A value shorter than two characters gives Mid a negative
                    ' length, which throws, and the method returns an empty string.
                    strFilterType = Mid(strConditionRest, 2, Len(strConditionRest) - 2)
                    strFieldValue = Left(Trim(strFilterType), 1)

                    ' If the value's first non-space character is a LIKE wildcard or '[', its
                    ' first occurrence is wrapped in brackets so LIKE matches it literally; for
                    ' example, %off becomes [%]off. Later occurrences are left as they are.
                    If (strFieldValue = "%") Then
                        strFilterType = Replace(strFilterType, "%", "[%]", , 1, CompareMethod.Text)
                    ElseIf (strFieldValue = "_") Then
                        strFilterType = Replace(strFilterType, "_", "[_]", , 1, CompareMethod.Text)
                    ElseIf (strFieldValue = "[") Then
                        strFilterType = Replace(strFilterType, "[", "[[]", , 1, CompareMethod.Text)
                    End If

                    ' Embedded single quotes are doubled so the value stays one SQL string
                    ' literal; for example, it's becomes it''s.
                    strFilterType = Replace(strFilterType, "'", "''")
                    strConditionRest = "'" & strFilterType & "%'"
                    ' Trace: "AND [Name] starts with 'abc'" yields " AND [Name]  LIKE  'abc%'".
                    ' The doubled spaces around LIKE come from the operator's own spaces plus the
                    ' joining ones.
                    strResult = " " & strConditionBefore & strFieldName & " " & strFilterCondition & " " & strConditionRest

                Case " ends with "
                    strFilterCondition = " LIKE "

                    strFilterType = Mid(strConditionRest, 2, Len(strConditionRest) - 2)
                    strFieldValue = Left(Trim(strFilterType), 1)

                    If (strFieldValue = "%") Then
                        strFilterType = Replace(strFilterType, "%", "[%]", , 1, CompareMethod.Text)
                    ElseIf (strFieldValue = "_") Then
                        strFilterType = Replace(strFilterType, "_", "[_]", , 1, CompareMethod.Text)
                    ElseIf (strFieldValue = "[") Then
                        strFilterType = Replace(strFilterType, "[", "[[]", , 1, CompareMethod.Text)
                    End If

                    strFilterType = Replace(strFilterType, "'", "''")
                    ' For ends with, the wildcard goes in front instead, so log becomes '%log'.
                    strConditionRest = "'%" & strFilterType & "'"
                    strResult = " " & strConditionBefore & strFieldName & " " & strFilterCondition & " " & strConditionRest

                Case " does not start with "
                    ' Same escaping as starts with, but with NOT LIKE and a trailing %, so rows
                    ' whose value begins with the text are excluded.
                    strFilterCondition = " NOT LIKE "
                    strFilterType = Mid(strConditionRest, 2, Len(strConditionRest) - 2)
                    strFieldValue = Left(Trim(strFilterType), 1)

                    If (strFieldValue = "%") Then
                        strFilterType = Replace(strFilterType, "%", "[%]", , 1, CompareMethod.Text)
                    ElseIf (strFieldValue = "_") Then
                        strFilterType = Replace(strFilterType, "_", "[_]", , 1, CompareMethod.Text)
                    ElseIf (strFieldValue = "[") Then
                        strFilterType = Replace(strFilterType, "[", "[[]", , 1, CompareMethod.Text)
                    End If

                    strFilterType = Replace(strFilterType, "'", "''")
                    strConditionRest = "'" & strFilterType & "%'"
                    strResult = " " & strConditionBefore & strFieldName & " " & strFilterCondition & " " & strConditionRest

                Case " does not end with "
                    strFilterCondition = " NOT LIKE "
                    strFilterType = Mid(strConditionRest, 2, Len(strConditionRest) - 2)
                    strFieldValue = Left(Trim(strFilterType), 1)

                    If (strFieldValue = "%") Then
                        strFilterType = Replace(strFilterType, "%", "[%]", , 1, CompareMethod.Text)
                    ElseIf (strFieldValue = "_") Then
                        strFilterType = Replace(strFilterType, "_", "[_]", , 1, CompareMethod.Text)
                    ElseIf (strFieldValue = "[") Then
                        strFilterType = Replace(strFilterType, "[", "[[]", , 1, CompareMethod.Text)
                    End If

                    strFilterType = Replace(strFilterType, "'", "''")
                    strConditionRest = "'%" & strFilterType & "'"
                    strResult = " " & strConditionBefore & strFieldName & " " & strFilterCondition & " " & strConditionRest
                Case " contains "
                    strFilterCondition = " LIKE "
                    strFilterType = Mid(strConditionRest, 2, Len(strConditionRest) - 2)
                    strFieldValue = Left(Trim(strFilterType), 1)

                    If (strFieldValue = "%") Then
                        strFilterType = Replace(strFilterType, "%", "[%]", , 1, CompareMethod.Text)
                    ElseIf (strFieldValue = "_") Then
                        strFilterType = Replace(strFilterType, "_", "[_]", , 1, CompareMethod.Text)
                    ElseIf (strFieldValue = "[") Then
                        strFilterType = Replace(strFilterType, "[", "[[]", , 1, CompareMethod.Text)
                    End If

                    strFilterType = Replace(strFilterType, "'", "''")
                    ' The value is wrapped in % on both sides, so err becomes '%err%' and matches
                    ' anywhere in the field.
                    strConditionRest = "'%" & strFilterType & "%'"
                    strResult = " " & strConditionBefore & strFieldName & " " & strFilterCondition & " " & strConditionRest
                Case " does not contain "
                    strFilterCondition = " NOT LIKE "
                    strFilterType = Mid(strConditionRest, 2, Len(strConditionRest) - 2)

                    strFieldValue = Left(Trim(strFilterType), 1)

                    If (strFieldValue = "%") Then
                        strFilterType = Replace(strFilterType, "%", "[%]", , 1, CompareMethod.Text)
                    ElseIf (strFieldValue = "_") Then
                        strFilterType = Replace(strFilterType, "_", "[_]", , 1, CompareMethod.Text)
                    ElseIf (strFieldValue = "[") Then
                        strFilterType = Replace(strFilterType, "[", "[[]", , 1, CompareMethod.Text)
                    End If

                    strFilterType = Replace(strFilterType, "'", "''")
                    strConditionRest = "'%" & strFilterType & "%'"
                    ' The operator is joined straight to the value with no extra space, giving for
                    ' example " [Name]  NOT LIKE '%err%'"; the operator's own trailing space keeps
                    ' them apart.
                    strResult = " " & strConditionBefore & strFieldName & " " & strFilterCondition & "" & strConditionRest
                Case Else
                    ' Unhandled operators return the original input, prefix included, behind one
                    ' leading space; for example, 'OR [Size] > 10' becomes ' OR [Size] > 10'.
                    strResult = " " & strFilterValue
            End Select
            Return strResult
        Catch ex As Exception
            'Write the error details in the error log.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", MethodBase.GetCurrentMethod.Name, ex.Message)
            ' Any parse error is logged and yields an empty string, so the caller receives no
            ' clause for this filter.
            Return String.Empty
        End Try
    End Function

#End Region

End Class  'Class End
