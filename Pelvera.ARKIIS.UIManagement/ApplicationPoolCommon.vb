Imports System.IO
Imports System.Data.OleDb
Imports Pelvera.ARKIIS.Common
Imports Microsoft.Web.Administration
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports Pelvera.ARKIIS.Reporting
Imports System.Xml.Serialization
Imports System.Windows.Forms


''' <summary>
''' One instance carries state between calls: the display methods store the server, query and tab
''' names in fields, and the progress handlers read those same fields. Collection therefore always
''' works on the server last passed to a display method.
''' </summary>
Public Class ApplicationPoolCommon
    Implements ISchedule
    ''' <summary>
    ''' Set by every display method from its serverName argument. The collectors open the remote
    ''' server with this value, and EnumSelectedAppPoolforPowerExport matches [Server Name] rows on
    ''' it.
    ''' </summary>
    Public _serverName As String = String.Empty
    ''' <summary>
    ''' File name of the pool database. It is joined with the startup folder for normal collection
    ''' and with _applicationPathforPowerExport for power-export collection, and the built-in report
    ''' method passes it bare to DataBase.
    ''' </summary>
    Dim _appPoolMDBName As String = "AppPoolDataDB.mdb"
    ''' <summary>
    ''' Computed once when the instance is created from the startup folder and the file name above.
    ''' The parameterless CollectAppPoolsData opens this path.
    ''' </summary>
    Public _appMDBPath As String = Product.GetApplicationStartupPath & "\" & _appPoolMDBName
    ''' <summary>
    ''' Tab name that chooses the report in both tab-driven display methods; each call overwrites it
    ''' from its topselectedTabName argument.
    ''' </summary>
    Public _topSelectedTabName As String
    ''' <summary>
    ''' Cleared at the start of each tab-driven display and set again only when the top tab is
    ''' Recycling, where it selects General, Periodic Restart or Recycling EventLog.
    ''' </summary>
    Public _bottomSelectedTabName As String
    Dim _serverLevel As Boolean
    Public _appPoolLevel As Boolean
    Public _selectedNodeFullPath As String
    Private _MDBName As String
    ''' <summary>
    ''' Folder used in power-export mode. It is handed to DataBase as PowerExportPath, and the
    ''' single-pool collector writes AppPoolDataDB.mdb inside it.
    ''' </summary>
    Public _applicationPathforPowerExport As String = String.Empty
    Public _webSiteSetting As Boolean = False
    Public _dotNetSetting As Boolean = False
    Public _treeviewVisible As Boolean = True
    Public _treeviewSize As Integer
    ''' <summary>
    ''' Filled from the DataBase object's _currentMDB after a tab-driven display and passed back to
    ''' the caller as currentDBName.
    ''' </summary>
    Public _currentDBName As String
    ''' <summary>
    ''' Base report query without any filter. Each display method overwrites it, and the where
    ''' clause returned to callers is cut from it, so it must contain the text "where".
    ''' </summary>
    Public _currentQuery As String
    Public TreeviewImageKey As String
    ''' <summary>
    ''' Pool name stored by GetSelectedProperties and matched against [Application Pool Name] by
    ''' DiplayAppPoolLevelProperty.
    ''' </summary>
    Public _SelectedAppPool As String
    ''' <summary>
    ''' During power export, picks between the built-in and the standard power-report task table.
    ''' GetSelectedProperties sets it, and the built-in report method forces it to True.
    ''' </summary>
    Dim IsBuiltinReportsSelected As Boolean
    ''' <summary>
    ''' Set to False before each collection run and to True by the ProcessCancel handler when the
    ''' user confirms. The collection loops stop only when it is True.
    ''' </summary>
    Dim isCanceled As Boolean = False
    ''' <summary>
    ''' Raw SQL condition text. When it is not empty, the server-level display wraps it in
    ''' parentheses and ANDs it onto the grid query only; it never becomes part of _currentQuery or
    ''' resultQuery.
    ''' </summary>
    Public SelectedSiteorPool As String
    ''' <summary>
    ''' Shared output of the filter builder. It is reset to empty before each call so that a query
    ''' built for an earlier report is not carried over.
    ''' </summary>
    Dim finalQuery As String
    ''' <summary>
    ''' Declared WithEvents so that the ProcessStart and ProcessCancel handlers below follow
    ''' whichever instance the field holds. Assigning a new instance wires them to it, and setting
    ''' the field to Nothing detaches them.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True)

    Public ISPowerExport As Boolean = False 'For Power export -Pass the Temporary Path as DB-Path and destination path for saving the output as Table name when it is true
    ''' <summary>
    ''' Power-export task whose rows EnumSelectedAppPoolforPowerExport reads. It must be set before
    ''' a power-export collection starts.
    ''' </summary>
    Public TaskName As String = String.Empty
    ''' <summary>
    ''' Set to True when a power-export collection is cancelled. EnumSelectedAppPoolforPowerExport
    ''' checks it before each pool, and IsCancelSchedule exposes it through ISchedule.
    ''' </summary>
    Public IsCancelPowerExportScheduling As Boolean

    ''' <summary>
    ''' [Report Type] values stored in tblQuickAndAdvancedFilter and the saved-filter tables. The
    ''' built-in value turns on field-name remapping in DisplayAdvancedFilterCondition.
    ''' </summary>
    Private Const StandardReportType As String = "0"
    Private Const BuiltinReportType As String = "5"
    ''' <summary>
    ''' Caption of the cancel confirmation box.
    ''' </summary>
    Private Const gstrProductShortName As String = "ARKIIS"

    ''' <summary>
    ''' Server-level report. Every tab case follows the same pattern: pick a report ID from 129 to
    ''' 136, set _currentQuery to all rows of tableName for the server, then fill the grid. For
    ''' example, top tab Recycling with bottom tab Periodic Restart gives report ID 135 and a
    ''' DISTINCT read. A tab name outside the listed cases fills nothing and keeps _currentQuery
    ''' from the previous call. The remaining ByRef outputs are written after the Select Case, so an
    ''' exception leaves them as they came in; only reportID and resultQuery are set inside the
    ''' cases.
    ''' </summary>
    Sub DisplayAppPoolsProperties(ByVal activeForm As Object, ByVal serverName As String, ByVal topselectedTabName As String, ByVal bottomSelectedTabName As String, ByVal MDBName As String, ByVal tableName As String, ByVal datagrid As DataGridView, ByRef currentQuery As String, ByRef resultQuery As String, ByRef tableNameforSelectedField As String, ByRef currentDBName As String, ByRef reportID As String, ByRef refreshServerName As String, ByRef advancedFilterWhereClause As String, Optional ByRef appPoolTabVisible As Boolean = False)
        Dim objDB As New DataBase
        Dim selected As String = String.Empty
        Dim fields As String = String.Empty
        Dim advNewQuery As String
        ' Cleared on entry so that a non-Recycling tab does not keep the sub-tab from an earlier
        ' call.
        _bottomSelectedTabName = ""
        Me._topSelectedTabName = topselectedTabName
        _serverName = serverName
        _MDBName = MDBName ' IISGlobalDatabase.mdb
        fields = "*"
        ' The flag is set on this method's own DataBase object, so each call decides it afresh
        ' from ISPowerExport.
        If ISPowerExport = True Then 'For PowerExport-Set the PowerExportPath and ISPowerExport Property for accessing the Temporary Path
            objDB.ISPowerExport = True
            objDB.PowerExportPath = _applicationPathforPowerExport
        Else
            objDB.ISPowerExport = False
        End If
        Try
            ' No rows for this server in tableName means nothing has been collected yet. A fresh
            ' ProcessStatusUpdater is then created and started so its ProcessStart handler can
            ' collect the data; when rows already exist, the stored data is shown without
            ' collecting.
            If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName), MDBName) = 0 Then
                'Reporting engine needs to be invoked for collecting the data and populating into the tables not available
                'This is for invoking the reporting engine dll and getting the data
                isCanceled = False
                ' Assigning through the WithEvents field attaches the handlers to the new updater.
                ' isCanceled was reset just above so that a cancel from an earlier run does not
                ' stop this one.
                processStatusUpdater = New ProcessStatusUpdater(True)
                processStatusUpdater.StartProcess(activeForm, "", Nothing)
            End If

            ' Each case assigns a fixed report ID. That ID keys both the tblQuickAndAdvancedFilter
            ' lookup and the saved filter definitions.
            Select Case Me._topSelectedTabName
                Case "General"
                    reportID = "129"
                    ' Built with the server condition only. Its where clause is what callers
                    ' receive as advancedFilterWhereClause and what the filters are appended to.
                    Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName)
                    '-----Apply Advanced filter----
                    If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                        ' With no filter row for this report, the grid is read directly. The
                        ' site/pool clause, when present, narrows only what the grid shows.
                        If SelectedSiteorPool = String.Empty Then 'Dipslay the Report for Selected Server
                            objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName), datagrid, MDBName, False, False)
                        Else                                      'Displays the Report for Selected Site or Pool
                            objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName) & " AND (" & SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                        End If
                        ' resultQuery is the base query even when the site/pool clause narrowed
                        ' the grid.
                        resultQuery = _currentQuery
                    Else
                        ' finalQuery is a class field, cleared here so that a failed build cannot
                        ' leave another report's query behind.
                        finalQuery = ""
                        ' A False result means an exception was logged inside the builder. In that
                        ' case the grid is not filled and resultQuery keeps its incoming value.
                        If Me.GetFilterConditionforQuickFilterORAdvancedfilter(reportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                            'Update the Advanced Filter Query to the Standard Report Query
                            resultQuery = finalQuery
                            ' The filtered query already holds the server condition from
                            ' _currentQuery. SelectedSiteorPool is not applied on this path.
                            objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                ' CPU, Process Model, Process Orphaning and Rapid Fail Protection repeat the
                ' General pattern with report IDs 130 to 133.
                Case "CPU"
                    reportID = "130"
                    ' appPoolTabVisible is cleared by CPU, Process Model, Process Orphaning and
                    ' Rapid Fail Protection. General and the Recycling sub-tabs leave the caller's
                    ' value.
                    appPoolTabVisible = False
                    Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName)
                    '-----Apply Advanced filter----
                    If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                        If SelectedSiteorPool = String.Empty Then  'Dipslay the Report for Selected Server
                            objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName), datagrid, MDBName, False, False)
                        Else                                       'Displays the Report for Selected Site or Pool
                            objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName) & " AND (" & SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                        End If
                        resultQuery = _currentQuery
                    Else
                        finalQuery = ""
                        If Me.GetFilterConditionforQuickFilterORAdvancedfilter(reportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                            'Update the Advanced Filter Query to the Standard Report Query
                            resultQuery = finalQuery
                            objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                Case "Process Model"
                    appPoolTabVisible = False
                    reportID = "131"
                    Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName)
                    '-----Apply Advanced filter----
                    If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                        If SelectedSiteorPool = String.Empty Then  'Dipslay the Report for Selected Server
                            objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName), datagrid, MDBName, False, False)
                        Else                                       'Displays the Report for Selected Site or Pool
                            objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName) & " AND (" & SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                        End If
                        resultQuery = _currentQuery
                    Else
                        finalQuery = ""
                        If Me.GetFilterConditionforQuickFilterORAdvancedfilter(reportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                            'Update the Advanced Filter Query to the Standard Report Query
                            resultQuery = finalQuery
                            objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                Case "Process Orphaning"
                    appPoolTabVisible = False
                    reportID = "132"
                    Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName)
                    '-----Apply Advanced filter----
                    If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                        If SelectedSiteorPool = String.Empty Then  'Dipslay the Report for Selected Server
                            objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName), datagrid, MDBName, False, False)
                        Else                                       'Displays the Report for Selected Site or Pool
                            objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName) & " AND (" & SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                        End If
                        resultQuery = _currentQuery
                    Else
                        finalQuery = ""
                        If Me.GetFilterConditionforQuickFilterORAdvancedfilter(reportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                            'Update the Advanced Filter Query to the Standard Report Query
                            resultQuery = finalQuery
                            objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                Case "Rapid Fail Protection"
                    reportID = "133"
                    appPoolTabVisible = False
                    Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName)
                    '-----Apply Advanced filter----
                    If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                        If SelectedSiteorPool = String.Empty Then  'Dipslay the Report for Selected Server
                            objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName), datagrid, MDBName, False, False)
                        Else                                       'Displays the Report for Selected Site or Pool
                            objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName) & " AND (" & SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                        End If
                        resultQuery = _currentQuery
                    Else
                        finalQuery = ""
                        If Me.GetFilterConditionforQuickFilterORAdvancedfilter(reportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                            'Update the Advanced Filter Query to the Standard Report Query
                            resultQuery = finalQuery
                            objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                Case "Recycling"
                    ' Only Recycling reads the bottom tab. Its three sub-tabs use report IDs 134
                    ' to 136 and read the grid with DISTINCT, while _currentQuery and resultQuery
                    ' stay without DISTINCT.
                    Me._bottomSelectedTabName = bottomSelectedTabName
                    Select Case Me._bottomSelectedTabName
                        Case "General"
                            reportID = "134"
                            Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName)
                            '-----Apply Advanced filter----
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                                If SelectedSiteorPool = String.Empty Then 'Dipslay the Report for Selected Server
                                    objDB.ReadRecord("Select distinct " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName), datagrid, MDBName, False, False)
                                Else                             'Dipslay the Report for Selected Site or Pool
                                    objDB.ReadRecord("Select distinct " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName) & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                finalQuery = ""
                                If Me.GetFilterConditionforQuickFilterORAdvancedfilter(reportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                                    'Update the Advanced Filter Query to the Standard Report Query
                                    resultQuery = finalQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "Periodic Restart"
                            reportID = "135"
                            Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName)
                            '-----Apply Advanced filter----
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                                If SelectedSiteorPool = String.Empty Then 'Dipslay the Report for Selected Server
                                    objDB.ReadRecord("Select distinct " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName), datagrid, MDBName, False, False)
                                Else                                       'Dipslay the Report for Selected Site or Pool
                                    objDB.ReadRecord("Select distinct " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName) & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                finalQuery = ""
                                If Me.GetFilterConditionforQuickFilterORAdvancedfilter(reportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                                    'Update the Advanced Filter Query to the Standard Report Query
                                    resultQuery = finalQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "Recycling EventLog"
                            reportID = "136"
                            Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName)
                            '-----Apply Advanced filter----
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                                If SelectedSiteorPool = String.Empty Then 'Dipslay the Report for Selected Server
                                    objDB.ReadRecord("Select distinct " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName), datagrid, MDBName, False, False)
                                Else                                      'Dipslay the Report for Selected Site or Pool
                                    objDB.ReadRecord("Select distinct " & fields & " from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName) & " AND (" & Me.SelectedSiteorPool & ")", datagrid, MDBName, False, False)
                                End If
                                resultQuery = _currentQuery
                            Else
                                finalQuery = ""
                                If Me.GetFilterConditionforQuickFilterORAdvancedfilter(reportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                                    'Update the Advanced Filter Query to the Standard Report Query
                                    resultQuery = finalQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                    End Select
            End Select
            ' _currentMDB is whatever the DataBase object recorded during its reads; it goes back
            ' to the caller as currentDBName.
            Me._currentDBName = objDB._currentMDB
            advNewQuery = _currentQuery
            ' Keeps the text from the first "where" to the end. For "Select * from tblCPUSettings
            ' where [Server name] = " plus the quoted server, the result is "where [Server name] =
            ' " plus the quoted server, which callers reuse for advanced filters.
            advNewQuery = Mid(advNewQuery, InStr(advNewQuery, "where"))
            currentQuery = _currentQuery
            currentDBName = _currentDBName
            tableNameforSelectedField = tableName
            ' Returned so that the caller can rerun the same report for the same server on
            ' refresh.
            refreshServerName = _serverName
            advancedFilterWhereClause = advNewQuery
        Catch ex As Exception
            ' Errors are only logged. The caller sees no failure signal beyond ByRef outputs left
            ' as they were.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", Reflection.MethodBase.GetCurrentMethod().Name(), ex.Message)
        Finally
            objDB = Nothing
            ' Dropping the updater detaches its handlers. A later call creates a new one only when
            ' collection is needed again.
            processStatusUpdater = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Pool-level variant of the server display. It follows the same flow with report IDs 137 to
    ''' 144, and every query is also limited to [Application Pool Name] equal to _SelectedAppPool,
    ''' so GetSelectedProperties must have set that field first. SelectedSiteorPool is not used
    ''' here. reportID is copied from a local only at the end: an unmatched tab returns an empty
    ''' reportID, and an exception leaves the caller's value unchanged.
    ''' </summary>
    Sub DiplayAppPoolLevelProperty(ByVal activeForm As Object, ByVal serverName As String, ByVal topselectedTabName As String, ByVal bottomSelectedTabName As String, ByVal MDBName As String, ByVal tableName As String, ByVal datagrid As DataGridView, ByRef currentQuery As String, ByRef resultQuery As String, ByRef tableNameforSelectedField As String, ByRef currentDBName As String, ByRef reportID As String, ByRef refreshServerName As String, ByRef advancedFilterWhereClause As String, Optional ByRef appPoolTabVisible As Boolean = False)
        Dim objDB As New DataBase
        Dim advNewQuery As String
        Dim selectedAppPool As String = String.Empty
        Dim getReportQuery As String = String.Empty
        Dim fields As String = String.Empty
        Dim selectedReportID As String = String.Empty
        Try
            _bottomSelectedTabName = ""
            ' Copied into a local so that the whole call uses one pool name.
            selectedAppPool = Me._SelectedAppPool
            Me._topSelectedTabName = topselectedTabName
            _serverName = serverName
            _MDBName = MDBName ' IISGlobalDatabase.mdb
            fields = "*"
            ' Collection is triggered only when the server has no rows at all in tableName. A
            ' selected pool that is absent while the server has other rows does not start one.
            If objDB.NumberOfRecords("select count(*) from " & tableName & " where [Server Name] = " & objDB.Quotes(_serverName), MDBName) = 0 Then
                'Reporting engine needs to be invoked for collecting the data and populating into the tables not available
                'This is for invoking the reporting engine dll and getting the data
                isCanceled = False
                processStatusUpdater = New ProcessStatusUpdater(True)
                processStatusUpdater.StartProcess(activeForm, "", Nothing)
            End If

            Select Case Me._topSelectedTabName
                Case "General"
                    selectedReportID = "137"
                    ' Every top tab except Recycling clears appPoolTabVisible.
                    appPoolTabVisible = False
                    ' The same text is read into the grid below and returned as the base query;
                    ' filters are appended to it.
                    Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                    " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool)
                    '-----Apply Advanced filter----
                    If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(selectedReportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                        objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                        " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool), datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        finalQuery = ""
                        ' The filter lookup uses the pool-level report ID, so pool-level filters
                        ' are kept apart from server-level ones for the same tab.
                        If Me.GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                            'Update the Advanced Filter Query to the Standard Report Query
                            resultQuery = finalQuery
                            objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                Case "CPU"
                    selectedReportID = "138"
                    appPoolTabVisible = False
                    Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                    " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool)
                    '-----Apply Advanced filter----
                    If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(selectedReportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                        objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                        " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool), datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        finalQuery = ""
                        If Me.GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                            'Update the Advanced Filter Query to the Standard Report Query
                            resultQuery = finalQuery
                            objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                Case "Process Model"
                    selectedReportID = "139"
                    appPoolTabVisible = False
                    Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                        " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool)
                    '-----Apply Advanced filter----
                    If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(selectedReportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                        objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                        " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool), datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        finalQuery = ""
                        If Me.GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                            'Update the Advanced Filter Query to the Standard Report Query
                            resultQuery = finalQuery
                            objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                Case "Process Orphaning"
                    selectedReportID = "140"
                    appPoolTabVisible = False
                    Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                                      " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool)
                    '-----Apply Advanced filter----
                    If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(selectedReportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                        objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                     " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool), datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        finalQuery = ""
                        If Me.GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                            'Update the Advanced Filter Query to the Standard Report Query
                            resultQuery = finalQuery
                            objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                Case "Rapid Fail Protection"
                    selectedReportID = "141"
                    appPoolTabVisible = False
                    Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                                                      " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool)
                    '-----Apply Advanced filter----
                    If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(selectedReportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                        objDB.ReadRecord("Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                                                      " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool), datagrid, MDBName, False, False)
                        resultQuery = _currentQuery
                    Else
                        finalQuery = ""
                        If Me.GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                            'Update the Advanced Filter Query to the Standard Report Query
                            resultQuery = finalQuery
                            objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                        End If
                    End If
                Case "Recycling"
                    Me._bottomSelectedTabName = bottomSelectedTabName
                    ' Sub-tabs General, Periodic Restart and Recycling EventLog map to report IDs
                    ' 142 to 144 and read the grid with DISTINCT.
                    Select Case Me._bottomSelectedTabName
                        Case "General"
                            selectedReportID = "142"
                            Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                                  " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool)
                            '-----Apply Advanced filter----
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(selectedReportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                                objDB.ReadRecord("Select distinct " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                                 " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool), datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                finalQuery = ""
                                If Me.GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                                    'Update the Advanced Filter Query to the Standard Report Query
                                    resultQuery = finalQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "Periodic Restart"
                            selectedReportID = "143"
                            Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                                                " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool)
                            '-----Apply Advanced filter----
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(selectedReportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                                objDB.ReadRecord("Select distinct " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                                " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool), datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                finalQuery = ""
                                If Me.GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                                    'Update the Advanced Filter Query to the Standard Report Query
                                    resultQuery = finalQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                        Case "Recycling EventLog"
                            selectedReportID = "144"
                            Me._currentQuery = "Select " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                                " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool)
                            '-----Apply Advanced filter----
                            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(selectedReportID) & " AND [Report Type] = " & objDB.Quotes(StandardReportType), "IISGlobalDatabase.mdb") = 0 Then
                                objDB.ReadRecord("Select distinct " & fields & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName) & _
                                                " AND [Application Pool Name]= " & objDB.Quotes(selectedAppPool), datagrid, MDBName, False, False)
                                resultQuery = _currentQuery
                            Else
                                finalQuery = ""
                                If Me.GetFilterConditionforQuickFilterORAdvancedfilter(selectedReportID, StandardReportType, Me._currentQuery, finalQuery) = True Then
                                    'Update the Advanced Filter Query to the Standard Report Query
                                    resultQuery = finalQuery
                                    objDB.ReadRecord(resultQuery, datagrid, MDBName, False, False)
                                End If
                            End If
                    End Select
            End Select
            Me._currentDBName = objDB._currentMDB
            advNewQuery = _currentQuery
            advNewQuery = Mid(advNewQuery, InStr(advNewQuery, "where"))
            currentQuery = _currentQuery
            currentDBName = _currentDBName
            tableNameforSelectedField = tableName
            ' reportID is written here, after the Select Case, rather than inside each case.
            reportID = selectedReportID
            refreshServerName = _serverName
            advancedFilterWhereClause = advNewQuery
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPoolCommon", System.Reflection.MethodBase.GetCurrentMethod().Name(), ex.Message)
            objDB = Nothing
        Finally
            objDB = Nothing
            processStatusUpdater = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reads every application pool from the remote server's applicationHost configuration. For
    ''' each pool a dataCollector writes its properties through one connection to _appMDBPath, and
    ''' progress is reported per pool. OpenRemote runs before the Try, so a failure to reach the
    ''' server goes up to the ProcessStart handler, which logs it. If the connection does not open,
    ''' nothing is collected.
    ''' </summary>
    Private Sub CollectAppPoolsData()
        Dim iisManager As ServerManager = Nothing
        Dim appPoolCollect As Microsoft.Web.Administration.Configuration = Nothing
        Dim appPool As Object = Nothing
        Dim appPoolCollector As Object = Nothing
        Dim configurationSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim conn As Object = Nothing
        Dim appPoolCount As Integer
        Dim appPoolIndex As Integer
        Dim appPoolKeys As String
        Dim objDB As DataBase = Nothing
        iisManager = ServerManager.OpenRemote(_serverName)

        objDB = New DataBase
        Try
            'appPoolCollect Get all the application Pools
            appPoolCollect = iisManager.GetApplicationHostConfiguration()
            configurationSection = appPoolCollect.GetSection("system.applicationHost/applicationPools")
            appPoolCount = configurationSection.GetCollection().Count
            ' The index starts at 1 and is reported after each pool is written. With 4 pools,
            ' progress goes 25, 50, 75, 100; the / operator gives a floating result, and an empty
            ' collection never reaches the division.
            appPoolIndex = 1

            ' conn starts as Nothing, is given to OpenConnection, is then shared by every
            ' dataCollector in the loop, and is closed in Finally.
            If objDB.OpenConnection(conn, _appMDBPath) Then
                For Each appPool In configurationSection.GetCollection()

                    ' The pool name is read late-bound from the raw name attribute and is used
                    ' here only in the progress text.
                    appPoolKeys = appPool.RawAttributes.Item("name")
                    ' A new collector is built for each pool with the same arguments; it receives
                    ' the pool entry and the shared connection.
                    appPoolCollector = New dataCollector(configurationSection, _serverName, "", "", False, "", "", False, True, False, False)
                    appPoolCollector.getApplicationPoolProperties(appPool, conn)
                    'Handle the cancel process
                    If processStatusUpdater.IsCancelRequested Then
                        Me.processStatusUpdater.CancelProcess()
                        ' Exit Sub still runs the Finally block, so the connection is closed and
                        ' the ServerManager disposed. Pools already written stay in the database.
                        If isCanceled Then Exit Sub
                    End If
                    Me.processStatusUpdater.OnProcessStatusUpdate("Processing '" & appPoolKeys & "'", (appPoolIndex / appPoolCount) * 100)
                    appPoolIndex = appPoolIndex + 1

                    appPool = Nothing
                    appPoolCollector = Nothing
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            objDB.CloseConnection(conn)
            appPool = Nothing
            appPoolCollector = Nothing

            ' Disposes the remote ServerManager that was opened before the Try.
            iisManager.Dispose()
            iisManager = Nothing
            appPoolCollect = Nothing
            configurationSection = Nothing
            objDB = Nothing
        End Try

    End Sub 'CollectAppPoolsData

    ''' <summary>
    ''' Power-export variant that writes into AppPoolDataDB.mdb under
    ''' _applicationPathforPowerExport. It collects only the pool whose name equals
    ''' selectedPoolName, yet still walks every pool and reports progress for each. It runs once per
    ''' listed pool, so each call reopens the remote configuration; a name with no match writes
    ''' nothing.
    ''' </summary>
    Private Sub CollectAppPoolsData(ByVal selectedPoolName As String)
        Dim iisManager As ServerManager = Nothing
        Dim appPoolCollect As Microsoft.Web.Administration.Configuration = Nothing
        Dim appPool As Object = Nothing
        Dim appPoolCollector As Object = Nothing
        Dim configurationSection As Microsoft.Web.Administration.ConfigurationSection = Nothing
        Dim conn As Object = Nothing
        Dim appPoolCount As Integer
        Dim appPoolIndex As Integer
        Dim appPoolKeys As String
        Dim objDB As DataBase = Nothing
        iisManager = ServerManager.OpenRemote(_serverName)

        objDB = New DataBase
        Try
            'appPoolCollect Get all the application Pools
            appPoolCollect = iisManager.GetApplicationHostConfiguration()
            configurationSection = appPoolCollect.GetSection("system.applicationHost/applicationPools")
            appPoolCount = configurationSection.GetCollection().Count
            appPoolIndex = 1

            ' The target database sits in the power-export folder, not the startup folder used by
            ' the parameterless overload.
            If objDB.OpenConnection(conn, _applicationPathforPowerExport & "\" & _appPoolMDBName) Then

                For Each appPool In configurationSection.GetCollection()

                    appPoolKeys = appPool.RawAttributes.Item("name")
                    ' The raw name attribute is compared with the name
                    ' EnumSelectedAppPoolforPowerExport has already trimmed.
                    If appPoolKeys = selectedPoolName Then
                        appPoolCollector = New dataCollector(configurationSection, _serverName, "", "", False, "", "", False, True, False, False)
                        appPoolCollector.getApplicationPoolProperties(appPool, conn)
                    End If

                    'Handle the cancel process
                    If processStatusUpdater.IsCancelRequested Then
                        Me.processStatusUpdater.CancelProcess()
                        If isCanceled Then
                            ' Setting this flag makes EnumSelectedAppPoolforPowerExport skip its
                            ' remaining pools and makes IsCancelSchedule report the cancellation.
                            Me.IsCancelPowerExportScheduling = True
                            Exit Sub
                        End If
                    End If
                    ' Progress counts every pool on the server, not only the selected one, so the
                    ' bar reaches 100 on each call.
                    Me.processStatusUpdater.OnProcessStatusUpdate("Processing '" & appPoolKeys & "'", (appPoolIndex / appPoolCount) * 100)
                    appPoolIndex = appPoolIndex + 1

                    appPool = Nothing
                    appPoolCollector = Nothing
                Next

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        Finally
            objDB.CloseConnection(conn)
            appPool = Nothing
            appPoolCollector = Nothing

            iisManager.Dispose()
            iisManager = Nothing
            appPoolCollect = Nothing
            configurationSection = Nothing
            objDB = Nothing
        End Try

    End Sub 'CollectAppPoolsData

    'To get the Selected App pool and Reportview in the corresponding table inorder to DataCollect
    Sub EnumSelectedAppPoolforPowerExport(ByVal tableName As String, ByVal commonValue As String)

        ' Reads the rows for TaskName and the current server from tableName in
        ' IISGlobalDatabase.mdb. For each row, in table order, it runs the single-pool collector
        ' on the name found in column commonValue. Rows for other tasks or servers are ignored,
        ' and a name listed twice is collected twice.
        Dim dsInforecord As New DataSet
        Dim ConnForselectedAppPool As New OleDbConnection
        Dim objDB As New DataBase
        Dim objMyCommand As OleDbDataAdapter
        Dim ApppoolrowValue As Object
        Dim query, filename, databasepath, ApppoolValue, allApppoolValue As String

        allApppoolValue = String.Empty
        ApppoolValue = String.Empty
        ' This database stays under the startup folder even in power-export mode.
        filename = "IISGlobalDatabase.mdb"
        databasepath = Product.GetApplicationStartupPath & "\" & filename
        Try
            ' TaskName and _serverName must be set before the ProcessStart handler runs, because
            ' both go into this query.
            query = "Select * from " & tableName & " where [Task Name] = " & objDB.Quotes(TaskName) & " AND [Server Name] = " & objDB.Quotes(_serverName)
            If objDB.OpenConnection(ConnForselectedAppPool, databasepath) Then
                objMyCommand = New OleDbDataAdapter(query, ConnForselectedAppPool)
                ' The DataSet table is named with the literal text "Tables(0)". The loop below
                ' reaches it by index 0, which works because it is the only table filled.
                objMyCommand.Fill(dsInforecord, "Tables(0)")
                For Each ApppoolrowValue In dsInforecord.Tables(0).Rows
                    ' Checked before each row, so a cancel during one pool skips all the pools
                    ' still to come.
                    If IsCancelPowerExportScheduling = True Then
                        Exit Sub
                    End If
                    ' Late-bound read by column name. A DBNull cell cannot be converted to String,
                    ' so it would end the loop through the Catch.
                    ApppoolValue = ApppoolrowValue(commonValue)
                    ' Trimmed because the collector compares this name with = against the pool's
                    ' configured name.
                    ApppoolValue = Trim(ApppoolValue)
                    CollectAppPoolsData(ApppoolValue)
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod.Name(), ex.Message)
        Finally
            ' Runs even when a cancel exits early, since Exit Sub inside Try still runs Finally.
            objDB.CloseConnection(ConnForselectedAppPool)
        End Try
    End Sub

    ''' <summary>
    ''' Builds and shows a built-in report from a caller-chosen field list rather than from fixed
    ''' tabs. For Recycling, fieldName holds up to three groups separated by "/": group 0 for
    ''' tblRecycleGeneral (alias Gen), 1 for tblPeriodicRestart, 2 for tblRecycleEventLog, each a
    ''' comma list of bracketed columns. The other reports select fieldName directly from one table.
    ''' The function returns True when the grid was read, and False (its default value) when an
    ''' exception was logged.
    ''' </summary>
    Public Function DisplayAppPoolPropertiesforBuiltinReports(ByVal activeForm As Object, ByVal selectedReport As String, ByVal serverName As String, ByVal fieldName As String, ByVal datagrid As DataGridView, ByRef tableName As String, ByRef advancedFilterWhereClause As String, ByRef resultQuery As String, ByRef currentDB As String) As Boolean
        Dim advNewQuery As String
        Dim objDB As New Pelvera.ARKIIS.Common.DataBase
        Dim selected As String = String.Empty
        Dim fields As String = String.Empty
        Dim selectedTable As String = String.Empty
        Dim selectedQuery As String = String.Empty
        Dim tableCommonPart As String = String.Empty
        Dim pollQuery As String = ""
        Dim firstFields() As String = Nothing
        Dim commonPart As String = ""
        Dim selectedFields() As String
        Dim splitfield() As String
        ' report and TableList are parallel arrays. Index i pairs a table with its alias, and the
        ' position of a "/" group in fieldName picks the pair.
        Dim report() As String = {"Gen", "PeriodicRestart", "EventLog"}
        Dim TableList() As String = {"tblRecycleGeneral", "tblPeriodicRestart", "tblRecycleEventLog"}
        Try
            Me._serverName = serverName
            ' Forcing the built-in path makes a later power-export collection read
            ' tblAppPoolBuiltinPowerReports.
            Me.IsBuiltinReportsSelected = True

            If Me.ISPowerExport = True Then 'For PowerExport-Set the PowerExportPath and ISPowerExport Property for accessing the Temporary Path
                objDB.ISPowerExport = True
                objDB.PowerExportPath = Me._applicationPathforPowerExport
            Else
                objDB.ISPowerExport = False
            End If
            Select Case selectedReport
                Case "Recycling"
                    selectedTable = "tblRecycleGeneral"
                    ' For "[Application Pool Name],[A]/[B]", the groups are "[Application Pool
                    ' Name],[A]" and "[B]". This gives selectedQuery "Gen.[Application Pool Name],
                    ' Gen.[A], PeriodicRestart.[B], " and tableCommonPart "tblRecycleGeneral Gen,
                    ' tblPeriodicRestart PeriodicRestart, ". Field text is not trimmed, so spaces
                    ' in fieldName are kept.
                    selectedFields = Split(fieldName, "/")
                    If IsArray(selectedFields) Then
                        For index As Integer = 0 To UBound(selectedFields)
                            splitfield = Split(selectedFields(index), ",")
                            tableCommonPart = tableCommonPart & TableList(index) & " " & report(index) & ", "
                            For numIndex As Integer = 0 To UBound(splitfield)
                                selectedQuery = selectedQuery & report(index) & "." & splitfield(numIndex) & ", "
                            Next
                        Next

                        For reportIndex As Integer = 0 To UBound(selectedFields)
                            ' The join names the aliases in the FROM list. The first
                            ' term compares Gen with itself. The trailing AND is completed by the
                            ' server condition when the query is assembled.
                            commonPart = commonPart & report(0) & ".[Application Pool Name] = " & report(reportIndex) & ".[Application Pool Name] AND "
                        Next
                        ' Cutting at the last comma removes the trailing ", " left by both loops.
                        selectedQuery = selectedQuery.Substring(0, selectedQuery.LastIndexOf(","))
                        tableCommonPart = tableCommonPart.Substring(0, tableCommonPart.LastIndexOf(","))
                        ' With the example above the query becomes "Select Distinct
                        ' Gen.[Application Pool Name], Gen.[A], PeriodicRestart.[B] From
                        ' tblRecycleGeneral Gen, tblPeriodicRestart PeriodicRestart where
                        ' Gen.[Application Pool Name] = Gen.[Application Pool Name] AND
                        ' Gen.[Application Pool Name] = PeriodicRestart.[Application Pool Name]
                        ' AND Gen.[Server name] = " followed by the quoted server.
                        Me._currentQuery = "Select Distinct " & selectedQuery & " From " & tableCommonPart & " where " & commonPart & report(0) & ".[Server name] = " & objDB.Quotes(_serverName)
                    Else

                        _currentQuery = "Select Distinct Gen.[Server name], Gen.[Application Pool Name], Gen.[Disable Recycling for Configuration Changes], " & _
                                        "EventLog.[Private Memory Limit (KB)], EventLog.[Virtual Memory Limit (KB)], EventLog.[Request Limit], " & _
                                        "PeriodicRestart.[Isapi Reported Unhealthy], PeriodicRestart.[Virtual Memory Limit Exceeded] " & _
                                        "from tblRecycleGeneral Gen, tblRecycleEventLog EventLog, tblPeriodicRestart PeriodicRestart Group By Gen.[Server name], Gen.[Application Pool Name], Gen.[Disable Recycling for Configuration Changes], " & _
                                        "EventLog.[Private Memory Limit (KB)], EventLog.[Virtual Memory Limit (KB)], EventLog.[Request Limit], " & _
                                        "PeriodicRestart.[Isapi Reported Unhealthy], PeriodicRestart.[Virtual Memory Limit Exceeded] "
                    End If
                    pollQuery = fieldName
                    pollQuery = Replace(pollQuery, "/", ",")
                    firstFields = Split(pollQuery, ",")
                    ' Appends all three aliased tables to the incoming tableName, however many
                    ' groups were chosen, because the inner loop exits after its first pass.
                    ' Starting from an empty tableName, the result is "tblRecycleGeneral Gen,
                    ' tblPeriodicRestart PeriodicRestart, tblRecycleEventLog EventLog", so the
                    ' caller should pass it empty.
                    For tableIndex As Integer = 0 To UBound(TableList)
                        For subtableindex As Integer = 0 To UBound(report)
                            tableName = tableName & TableList(tableIndex) & " " & report(tableIndex) & ", "
                            Exit For
                        Next
                    Next
                    tableName = tableName.Substring(0, tableName.LastIndexOf(","))

                    firstFields = Split(selectedQuery, ",")
                ' Single-table reports take fieldName as a ready select list and return the table
                ' itself in tableName.
                Case "CPU"
                    selectedTable = "tblCPUSettings"
                    tableName = "tblCPUSettings"
                    Me._currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName)
                    pollQuery = fieldName
                    firstFields = Split(pollQuery, ",")
                Case "Process Model"
                    selectedTable = "tblProcessModelSettings"
                    tableName = "tblProcessModelSettings"
                    Me._currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName)
                    pollQuery = fieldName
                    firstFields = Split(pollQuery, ",")
                Case "Rapid Fail Protection"
                    selectedTable = "tblRapidFailProtection"
                    tableName = "tblRapidFailProtection"
                    Me._currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & objDB.Quotes(_serverName)
                    pollQuery = fieldName
                    firstFields = Split(pollQuery, ",")
            End Select

            ' Whether to collect is decided by the server's rows in selectedTable inside
            ' AppPoolDataDB.mdb. For Recycling, only tblRecycleGeneral is checked.
            Dim strCountQuery As String = "select count(*) from " & selectedTable & " where [Server name] = " & objDB.Quotes(_serverName)
            If objDB.NumberOfRecords(strCountQuery, _appPoolMDBName) = 0 Then
                processStatusUpdater = New ProcessStatusUpdater(True)
                isCanceled = False
                processStatusUpdater.StartProcess(activeForm, "", Nothing)
            End If
            ' Drops the updater whether or not one was started here, which detaches its handlers.
            If (Not (processStatusUpdater Is Nothing)) Then
                processStatusUpdater = Nothing
            End If
            ' The read always targets AppPoolDataDB.mdb by bare name. No saved quick or advanced
            ' filter is applied here, unlike the tab-driven displays.
            objDB.ReadRecord(_currentQuery, datagrid, _appPoolMDBName, False, False)
            advNewQuery = _currentQuery
            ' For the Recycling join, the tail starts at the join terms, so
            ' advancedFilterWhereClause begins "where Gen.[Application Pool Name] =
            ' Gen.[Application Pool Name] AND".
            advNewQuery = Mid(advNewQuery, InStr(advNewQuery, "where"))
            'Set the Private Values for use it in the other operations.
            advancedFilterWhereClause = advNewQuery
            resultQuery = _currentQuery
            currentDB = _appPoolMDBName
            DisplayAppPoolPropertiesforBuiltinReports = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common- ApplicationPoolsReportsforBuiltinReports", System.Reflection.MethodBase.GetCurrentMethod().Name(), ex.Message)
            objDB = Nothing
        Finally
            objDB = Nothing
            activeForm = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Stores the properties of the node selected in the tree view
    ''' </summary>
    Public Function GetSelectedProperties(ByVal imageKey As String, ByVal websitesetting As Boolean, ByVal dotNetSetting As Boolean, ByVal builtinReportSelected As Boolean, Optional ByVal selectedAppPoolID As String = "") As Boolean
        ' Only stores values, which other methods read later. _SelectedAppPool drives the
        ' pool-level query, and IsBuiltinReportsSelected picks the power-report table in the
        ' ProcessStart handler. An empty selectedAppPoolID is stored as it is.
        Try
            Me.TreeviewImageKey = imageKey
            Me._webSiteSetting = websitesetting
            Me._dotNetSetting = dotNetSetting
            Me._SelectedAppPool = selectedAppPoolID
            Me.IsBuiltinReportsSelected = builtinReportSelected
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod.Name(), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Handles the updater's ProcessCancel event by asking the user for confirmation. The answer is
    ''' stored in isCanceled, which the collection loops read right after calling CancelProcess;
    ''' answering No lets collection continue.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        Try
            If (MsgBox("Do you want to cancel this operation? ", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, gstrProductShortName) = MsgBoxResult.Yes) Then
                'Cancel the existing task
                isCanceled = True
            Else
                isCanceled = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod.Name(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Collection runs inside this handler. CanCancel is enabled first so that cancel requests can
    ''' reach the loops. In power export, it reads the pools listed for TaskName from the built-in
    ''' or the standard task table; otherwise it collects every pool. Exceptions, including a failed
    ''' remote connection, are logged and end the collection.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            Me.processStatusUpdater.CanCancel = True
            If ISPowerExport = True Then
                If IsBuiltinReportsSelected = True Then
                    EnumSelectedAppPoolforPowerExport("tblAppPoolBuiltinPowerReports", "Application Pool Name")
                Else
                    EnumSelectedAppPoolforPowerExport("tblAppPoolStandardPowerReports", "Application Pool Name")
                End If
            Else
                CollectAppPoolsData()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod.Name(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Becomes True once a power-export collection has been cancelled; no method in this class sets
    ''' it back to False.
    ''' </summary>
    Public ReadOnly Property IsCancelSchedule() As Boolean Implements ISchedule.IsCancelSchedule
        Get
            Return Me.IsCancelPowerExportScheduling
        End Get
    End Property

    ''' <summary>
    ''' Builds finalQuery for a report that has a tblQuickAndAdvancedFilter row. A quick filter wins
    ''' and is ANDed in parentheses onto currentQuery. Otherwise an advanced filter replaces the
    ''' query with one built from the saved columns and conditions, and otherwise currentQuery is
    ''' used unchanged. With no row at all, finalQuery keeps its incoming value.
    ''' </summary>
    Public Function GetFilterConditionforQuickFilterORAdvancedfilter(ByVal reportID As String, ByVal reportType As String, ByVal currentQuery As String, ByRef finalQuery As String) As Boolean
        Dim objDB As New Pelvera.ARKIIS.Common.DataBase
        Dim isQuickFilterApplied As Boolean = False
        Dim quickFilterName As String = String.Empty
        Dim fields As String = String.Empty
        Dim tables As String = String.Empty
        Dim conditions As String = String.Empty
        Dim isAdvancedFilterApplied As Boolean = False
        Dim advancedFilterName As String = String.Empty
        Dim quickFilterCondition As String = String.Empty
        Try

            ' Repeats the callers' count check, so the method gives the same result when called
            ' without it.
            If objDB.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & objDB.Quotes(reportType), "IISGlobalDatabase.mdb") <> 0 Then
                '--Checking for Quick Filter
                objDB.IsQuickFilterApplied(reportID, reportType, isQuickFilterApplied, quickFilterName)
                If isQuickFilterApplied = True Then
                    quickFilterCondition = DisplayQuickFilterCondition(quickFilterName)
                    ' With currentQuery "Select * from tblCPUSettings where [Server name] = " plus
                    ' the quoted server and a quick condition C, finalQuery is that text followed
                    ' by " AND (C)".
                    finalQuery = currentQuery & " AND (" & quickFilterCondition & ")"
                Else
                    '--Checking for Advanced Filter
                    objDB.IsAdvancedFilterApplied(reportID, reportType, isAdvancedFilterApplied, advancedFilterName)
                    If isAdvancedFilterApplied = True Then
                        ' The advanced query is built from saved columns, so it can select a
                        ' different field list and table than currentQuery; only currentQuery's
                        ' where clause is kept.
                        finalQuery = DisplayAdvancedFilterCondition(reportID, reportType, advancedFilterName, currentQuery)
                    Else
                        finalQuery = currentQuery
                    End If
                End If
            End If
            ' Returns True whenever no exception occurs, including when neither filter is active.
            ' In that case finalQuery is set to currentQuery, so the report is shown unfiltered.
            GetFilterConditionforQuickFilterORAdvancedfilter = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name(), ex.Message)
            GetFilterConditionforQuickFilterORAdvancedfilter = False
        Finally
            objDB = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Turns a stored quick-filter text into a condition. SeperatedFilterCondtions splits it into
    ''' fields, tables and conditions, and DataBase.IsNumeric, given the field name without
    ''' brackets, chooses between the numeric and the general condition builder. Returns an empty
    ''' string when the split fails or an exception is logged.
    ''' </summary>
    Private Function DisplayQuickFilterCondition(ByVal filtercondition As String) As String
        Dim objDB As New Pelvera.ARKIIS.Common.DataBase
        Dim finalQueryforQuickFilter As String = String.Empty
        Dim fields As String = String.Empty
        Dim tables As String = String.Empty
        Dim conditions As String = String.Empty
        Try
            '-----Seperating the conditions, fields, tables and criteria from the input
            If objDB.SeperatedFilterCondtions(filtercondition, fields, tables, conditions) Then

                ' Brackets are removed only for the IsNumeric test; both builders receive the
                ' trimmed field text with its brackets.
                Dim fieldnamehaveComma As String = Replace(fields, "[", "")
                fieldnamehaveComma = Replace(fieldnamehaveComma, "]", "")
                If objDB.IsNumeric(fieldnamehaveComma) Then
                    finalQueryforQuickFilter = objDB.PrepareFilterConditionforNumeric(Trim(fields), Trim(tables), conditions)
                Else
                    finalQueryforQuickFilter = objDB.PrepareFilterCondition(Trim(fields), Trim(tables), conditions)
                End If

            End If
            DisplayQuickFilterCondition = finalQueryforQuickFilter

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name(), ex.Message)
            DisplayQuickFilterCondition = String.Empty
        Finally
            objDB = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the full query for a named advanced filter from SavedFilters.src. The field list
    ''' and table come from tblSavedFilterColumnsList, the where clause from currentQuery, and extra
    ''' conditions from tblSavedFilterConditions in [Sno] order. Returns an empty string when any of
    ''' the three column-list checks finds nothing, or on an exception.
    ''' </summary>
    Private Function DisplayAdvancedFilterCondition(ByVal reportID As String, ByVal reportType As String, ByVal advancedFilterName As String, ByVal currentQuery As String) As String
        Dim selectQuery As String
        Dim filterConditions As String
        Dim adp As OleDbDataAdapter
        Dim filtercnt As Integer
        Dim fieldName As String
        Dim filterGroup As String
        Dim rowValue As Object
        Dim columnValue As Object
        Dim newQuery As String
        Dim filterQuery As String = ""
        Dim FinalQuery As String
        Dim sqlCon As OleDbConnection = Nothing
        Dim advancedFilterConditions As DataSet = Nothing
        Dim advancedFilterResult As String = ""
        Dim TableNameinAdvancedFilter As String
        Dim objDB As New Pelvera.ARKIIS.Common.DataBase
        Try
            DisplayAdvancedFilterCondition = String.Empty
            ' This name returns the class's _currentQuery field. The callers pass that same field
            ' as currentQuery, so both hold the base query.
            If advancedFilterName = "---No Filter---" Then
                DisplayAdvancedFilterCondition = _currentQuery
                Exit Function
            End If

            Dim savedFiltersPath As String = Product.GetApplicationStartupPath() & "\SavedFilters.src"
            newQuery = currentQuery
            ' Only the tail from the first "where" is kept; the saved field list and table replace
            ' the select part.
            newQuery = Mid(newQuery, InStr(newQuery, "where"))
            '---New GetFieldNameandTableName query, add the Criteria Column Name for respective filter selection is doubt.
            selectQuery = "Select count ([Filter Name]) from tblSavedFilterColumnsList where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & reportType
            ' reportType is concatenated without Quotes in every SavedFilters.src query, unlike
            ' the report ID. Each of the three checks ends the method with an empty result when
            ' its count is zero.
            If objDB.NumberOfRecords(selectQuery, "SavedFilters.src") = 0 Then
                Exit Function
            End If
            selectQuery = "Select count ([Field]) from tblSavedFilterColumnsList where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & objDB.Quotes(advancedFilterName)
            If objDB.NumberOfRecords(selectQuery, "SavedFilters.src") = 0 Then
                Exit Function
            End If
            selectQuery = "Select count ([Table Name]) from tblSavedFilterColumnsList where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & objDB.Quotes(advancedFilterName)
            If objDB.NumberOfRecords(selectQuery, "SavedFilters.src") = 0 Then
                Exit Function
            End If
            selectQuery = "Select [Field] from tblSavedFilterColumnsList where [Filter Name] = " & objDB.Quotes(advancedFilterName) & " AND [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & reportType
            ' The saved select list, and on the next call the saved table name, are returned as
            ' text and pasted directly into the query.
            fieldName = objDB.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(selectQuery, "SavedFilters.src")
            selectQuery = "Select [Table Name] from tblSavedFilterColumnsList where [Filter Name] = " & objDB.Quotes(advancedFilterName) & " AND [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & reportType
            TableNameinAdvancedFilter = objDB.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(selectQuery, "SavedFilters.src")
            If newQuery = String.Empty Then
                DisplayAdvancedFilterCondition = String.Empty
                Exit Function
            End If
            ' This is the baseline query, used as it stands when the filter has no saved
            ' conditions.
            FinalQuery = "Select Distinct " & fieldName & " from " & TableNameinAdvancedFilter & " " & newQuery
            selectQuery = "Select count ([Condition]) from tblSavedFilterConditions where [Report ID] = " & objDB.Quotes(reportID) & " AND [Report Type] = " & reportType & " AND [Filter Name] = " & objDB.Quotes(advancedFilterName)
            If objDB.NumberOfRecords(selectQuery, "SavedFilters.src") = 0 Then
                FinalQuery = "Select Distinct " & fieldName & " from " & TableNameinAdvancedFilter & " " & newQuery
            Else
                savedFiltersPath = Product.GetApplicationStartupPath() & "\SavedFilters.src"
                ' [Sno] ordering matters because the connector checks below treat a condition
                ' without a leading connector differently from the rest.
                selectQuery = "Select [Condition] from tblSavedFilterConditions where [Filter Name]= " & objDB.Quotes(advancedFilterName) & " AND [Report ID]= " & objDB.Quotes(reportID) & " AND [Report Type] = " & reportType & " ORDER BY [Sno]"
                If objDB.OpenConnection(sqlCon, savedFiltersPath) Then
                    adp = New OleDbDataAdapter(selectQuery, sqlCon)
                    advancedFilterConditions = New DataSet
                    adp.Fill(advancedFilterConditions, "AdvancedFilter")
                    ' Only the first column of each row is read (Exit For), and that is
                    ' [Condition], the single column selected.
                    For Each rowValue In advancedFilterConditions.Tables(0).Rows
                        For Each columnValue In advancedFilterConditions.Tables(0).Columns
                            filterConditions = rowValue(columnValue).ToString
                            filterGroup = objDB.ParseFilterQuery(Trim(filterConditions))
                            ' The connector test uses the raw trimmed condition, while filterGroup
                            ' holds ParseFilterQuery's output. InStr returning 1 means the text
                            ' starts with that connector.
                            filtercnt = InStr(Trim(filterConditions), "AND ")
                            If filtercnt <> 1 Then
                                filtercnt = InStr(Trim(filterConditions), "OR ")
                                If filtercnt <> 1 Then
                                    ' "AND (" is added only in front of a saved condition whose
                                    ' raw text starts with neither "AND " nor "OR " (case-sensitive).
                                    ' Later conditions are expected to begin with their own
                                    ' connector. A single ")" is appended after the loop, so
                                    ' exactly one stored condition per filter should lack a
                                    ' connector for the parentheses to balance.
                                    filterGroup = " AND ( " & filterGroup
                                End If
                            End If
                            ' For built-in reports, the first bracketed name in the group is
                            ' swapped for the name ChangeFilterFieldName gives for the tab that
                            ' GetSelectedTabName returns for this report ID.
                            If reportType = BuiltinReportType Then 'If selecting the Builtin reports- Changing the filterfield name to current ProductTab
                                'First will get the filterfield name
                                advancedFilterResult = objDB.GetSelectedTabName(reportID)
                                filterGroup = Trim(filterGroup)
                                filtercnt = InStr(filterGroup, "[")
                                Dim tabbreackpos As Integer = InStr(filterGroup, "]")
                                ' For filterGroup "AND ( [Pool] = 1", "[" is at 7 and "]" at 12,
                                ' so the length is 12 - 6 = 6 and Mid returns "[Pool]". A group
                                ' with no "[" gives Mid a start of 0, which raises into the Catch.
                                tabbreackpos = tabbreackpos - (filtercnt - 1)
                                Dim filterfield As String = Mid(filterGroup, filtercnt, tabbreackpos)
                                Dim originalFilterField As String = filterfield
                                filterfield = objDB.ChangeFilterFieldName(advancedFilterResult, filterfield, "")
                                ' Replace swaps every occurrence of that bracketed name in the
                                ' group, not just the first.
                                filterGroup = Replace(filterGroup, originalFilterField, filterfield)
                                ' Built-in groups are joined with a trailing space; standard
                                ' groups are concatenated exactly as ParseFilterQuery returned
                                ' them.
                                filterQuery = filterQuery & filterGroup & " "
                            Else
                                filterQuery = filterQuery & filterGroup
                            End If
                            Exit For
                        Next
                    Next
                    ' A single closing parenthesis ends the group opened by " AND ( ". For
                    ' built-in groups g1 and g2 the result is "Select Distinct fields from table
                    ' where ... AND ( g1 g2 )".
                    FinalQuery = "Select Distinct " & fieldName & " from " & TableNameinAdvancedFilter & " " & newQuery & " " & filterQuery & ")"
                End If
            End If
            If FinalQuery = String.Empty Then
                DisplayAdvancedFilterCondition = String.Empty
            Else
                DisplayAdvancedFilterCondition = FinalQuery
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            DisplayAdvancedFilterCondition = String.Empty
        Finally
            ' Closes the connection only when OpenConnection was reached and left sqlCon set.
            If sqlCon IsNot Nothing Then objDB.CloseConnection(sqlCon)
            objDB = Nothing
        End Try

    End Function
End Class
