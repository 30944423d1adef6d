' Builds and runs the queries behind the built-in ASP.NET virtual directory reports for one
' server, then fills a grid from the .NET report database. It also hands the query, its where
' clause, the table list and the database name back to the caller. The display method picks a
' single table or a set of joined tables from the selected tab and writes the chosen server and
' tab into shared class fields. When the server has no rows yet, it starts a status window whose
' cancel event is handled here. A path helper picks the database folder by export or comparison
' mode, and a setter records which tree node and scope the user selected.
Imports Pelvera.ARKIIS
Imports Pelvera.ARKIIS.Common
Imports Pelvera.Office.Application
Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.DLLInvoker
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ARKIIS.Common.UI
Imports Pelvera.ReportViewer.Manager
Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable


    ''' <summary>
    ''' Returns True once the grid is filled and the ByRef outputs are set; any exception is logged
    ''' and the function ends with its default False. fieldName carries the columns to show. For the
    ''' two multi-table tabs it holds one comma-separated group per table, with groups separated by
    ''' "/". In those two tabs tableName is appended to rather than replaced, so any text passed in
    ''' stays in front of the new list.
    ''' </summary>
    Public Function DisplayASPdotNETVirtualDirectoriesforBuiltinReports(ByVal activeForm As Object, ByVal selectedTab As String, ByVal serverCollection As String, ByVal fieldName As String, ByVal datagrid As DataGridView, ByRef tableName As String, ByRef advancedFilterWhereClause As String, ByRef resultQuery As String, ByRef currentDB As String) As Boolean

        Dim database As New DataBase
        Dim dbField As String = String.Empty
        Dim compare As String = String.Empty
        Dim j, f As Integer
        Dim query As String = ""
        Dim fieldNames() As String
        Dim temp1 As String
        Dim field As String = ""
        Dim tempfield As String = ""
        ' These arrays line up by index: TableNames(k) is aliased by dotnettables(k), and
        ' fieldName1(k) by dotnetfields(k). A "/" group at position k is read as columns of table
        ' k, so at most three groups fit; a fourth would index past the arrays and end in the
        ' Catch.
        Dim TableNames() As String = New String(2) {"tblVirCompilationGeneral", "tblVirCompilationBatch", "tblVirCompilationBehaviour"}
        Dim dotnettables() As String = New String(2) {"Gen", "Batch", "Behavior"}
        Dim fieldName1() As String = New String(2) {"tblVirDotNetRolesProvider", "tblVirDotNetUsersProvider", "tblVirDotNetProfileProvider"}
        Dim dotnetfields() As String = New String(2) {"DotNetRoles", "DotNetUsers", "DotNetProfile"}
        Dim selectedFields() As String = Nothing
        Dim ServerTable As String = ""
        Dim k As Integer
        Dim m As Integer
        Dim mainTable As String = ""

        Try
            database = New DataBase
            _serverName = serverCollection
            _topSelectedTabName = selectedTab
            BuiltinReportsTabName = selectedTab
            _webSiteSetting = True
            _dotNetSetting = False
            ' Tells the DataBase object whether to work against the power export folder, matching
            ' the mode the class is in.
            If ISPowerExport Then
                database.ISPowerExport = True
                database.PowerExportPath = _applicationPathforPowerExport
            Else
                database.ISPowerExport = False
            End If
            ' Tab names are matched exactly as strings, including the trailing space in
            ' "VirConnection Strings ".
            Select Case selectedTab
                Case "VirCompilation"
                    ServerTable = "tblVirCompilationGeneral"
                    ' Example: fieldName "[A],[B]/[C]" gives groups "[A],[B]" and "[C]". The loops
                    ' then build tempfield "Gen.[A], Gen.[B], Batch.[C], " and field
                    ' "tblVirCompilationGeneral Gen, tblVirCompilationBatch Batch, ".
                    fieldnames = Strings.Split(fieldName, "/")
                    If IsArray(fieldnames) Then
                        For k = 0 To UBound(fieldnames)
                            selectedFields = Strings.Split(fieldnames(k), ",")
                            field &= TableNames(k) & " " & dotnettables(k) & ", "
                            For f = 0 To UBound(selectedFields)
                                tempfield &= dotnettables(k) & "." & selectedFields(f) & ", "
                            Next
                        Next
                        ' Cuts at the last comma so the trailing ", " added by the loops is
                        ' dropped before the lists go into SQL.
                        tempfield = tempfield.Substring(0, tempfield.LastIndexOf(","))
                        field = field.Substring(0, field.LastIndexOf(","))
                        ' Starts at 1 because Gen is the base every other alias is joined to on
                        ' Site Index. With the example this adds "Gen.[Site Index] = Batch.[Site
                        ' Index] AND ", and the trailing AND is closed by the server filter. With
                        ' a single group no join is added.
                        For k = 1 To UBound(fieldnames)
                            compare &= dotnettables(0) & ".[Site Index] = " & dotnettables(k) & ".[Site Index] AND "
                        Next
                        ' Only Gen is filtered by server; the other tables are limited through the
                        ' Site Index join.
                        _currentQuery = "Select Distinct " & tempfield & " From " & field & " where " & compare & "Gen.[Server name] = " & database.Quotes(_serverName)
                    Else
                        _currentQuery = "Select Distinct G.[Server name],G.[Web Site Name],G.[Site Index], G.[Code Sub Directories],G.[Default Language],Batch.[Batch Compilations], B.[Number of Recompiles], B.[VB DOT NET Strict Compile Option] from tblVirCompilationGeneral G, tblVirCompilationBatch Batch, tblVirCompilationBehaviour B Group By G.[Server name],G.[Web Site Name],G.[Site Index], G.[Code Sub Directories],G.[Default Language],Batch.[Batch Compilations], B.[Number of Recompiles], B.[VB DOT NET Strict Compile Option]"

                    End If
                    mainTable = fieldName
                    mainTable = Strings.Replace(fieldName, "/", ",")
                    fieldNames = Strings.Split(mainTable, ",")
                    ' The inner loop leaves after its first pass, so each table is added once with
                    ' its own alias. This gives all three tables, however many groups fieldName
                    ' had.
                    For m = 0 To UBound(TableNames)
                        For j = 0 To UBound(dotnettables)
                            tableName = tableName & TableNames(m) & " " & dotnettables(m) & ", "
                            Exit For
                        Next
                    Next
                    tableName = tableName.Substring(0, tableName.LastIndexOf(","))
                    ' fieldNames ends as the alias-qualified column list, with the leading space
                    ' after each comma kept.
                    fieldNames = Strings.Split(tempfield, ",")
                Case "VirGlobalization"
                    tableName = "tblVirGlobalization"
                    ServerTable = "tblVirGlobalization"
                    ' Single-table tabs use fieldName as the select list unchanged and filter
                    ' directly on [Server name].
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName)
                    mainTable = fieldName

                    fieldNames = Strings.Split(mainTable, ",")
                Case "VirProfile"
                    tableName = "tblVirProfileProperties"
                    ServerTable = "tblVirProfileProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName)
                    mainTable = fieldName

                    fieldNames = Strings.Split(mainTable, ",")
                Case "VirTrust Levels"
                    tableName = "tblVirTrustProperties"
                    ServerTable = "tblVirTrustProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName)
                    mainTable = fieldName

                    fieldNames = Strings.Split(mainTable, ",")
                Case "VirApplication Settings"
                    tableName = "tblVirApplicationSetting"
                    ServerTable = "tblVirApplicationSetting"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName)
                    mainTable = fieldName

                    fieldNames = Strings.Split(mainTable, ",")
                Case "VirConnection Strings "
                    tableName = "tblVirConnectionStrings"
                    ServerTable = "tblVirConnectionStrings"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName)
                    mainTable = fieldName

                    fieldNames = Strings.Split(mainTable, ",")
                Case "VirMachine Key"
                    tableName = "tblVirMachineKeyProperties"
                    ServerTable = "tblVirMachineKeyProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName)
                    mainTable = fieldName

                    fieldNames = Strings.Split(mainTable, ",")
                Case "VirPages and Controls"
                    tableName = "tblVirPageProperties"
                    ServerTable = "tblVirPageProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName)
                    mainTable = fieldName
                    fieldNames = Strings.Split(mainTable, ",")
                Case "VirProviders"
                    ' The record count later runs against the profile provider table, while the
                    ' query itself filters through the DotNetRoles alias.
                    ServerTable = "tblVirDotNetProfileProvider"

                    fieldnames = Strings.Split(fieldName, "/")
                    If IsArray(fieldnames) Then
                        For k = 0 To UBound(fieldnames)
                            selectedFields = Strings.Split(fieldnames(k), ",")
                            field &= fieldName1(k) & " " & dotnetfields(k) & ", "
                            For f = 0 To UBound(selectedFields)
                                tempfield &= dotnetfields(k) & "." & selectedFields(f) & ", "
                            Next
                        Next
                        tempfield = tempfield.Substring(0, tempfield.LastIndexOf(","))
                        field = field.Substring(0, field.LastIndexOf(","))
                        For k = 1 To UBound(fieldnames)
                            compare &= dotnetfields(0) & ".[Site Index] = " & dotnetfields(k) & ".[Site Index] AND "
                        Next
                        _currentQuery = "Select Distinct " & tempfield & " From " & field & " where " & compare & "DotNetRoles.[Server name] = " & database.Quotes(_serverName)
                    Else
                        _currentQuery = "Select Distinct DotNetRoles.[Server name],DotNetRoles.[Web Site Name], DotNetRoles.[Site Index],DotNetRoles.[Provider Name],DotNetUsers.[Provider Name],DotNetProfile.[Provider Name] from tblVirDotNetRolesProvider DotNetRoles, tblVirDotNetUsersProvider DotNetUsers, tblVirDotNetProfileProvider DotNetProfile Group By DotNetRoles.[Server name],DotNetRoles.[Web Site Name], DotNetRoles.[Site Index],DotNetRoles.[Provider Name],DotNetUsers.[Provider Name],DotNetProfile.[Provider Name]"
                    End If

                    ' Here the field list comes from the database lookup for the tab instead of
                    ' from fieldName. It is overwritten at the end of this case by the qualified
                    ' list taken from tempfield.
                    mainTable = database.GetFieldNameForBuiltinReports(selectedTab)
                    mainTable = Strings.Replace(mainTable, "/", ",")
                    fieldNames = Strings.Split(mainTable, ",")
                    For m = 0 To UBound(fieldName1)
                        For j = 0 To UBound(dotnetfields)
                            tableName = tableName & fieldName1(m) & " " & dotnetfields(m) & ", "

                            Exit For
                        Next
                    Next
                    tableName = tableName.Substring(0, tableName.LastIndexOf(","))


                    fieldNames = Strings.Split(tempfield, ",")

                Case "VirSession State"
                    tableName = "tblVirSessionStateProperties"
                    ServerTable = "tblVirSessionStateProperties"
                    _currentQuery = "select Distinct " & fieldName & " from " & tableName & " where [Server name] = " & database.Quotes(_serverName)
                    mainTable = fieldName

                    fieldNames = Strings.Split(mainTable, ",")
            End Select
            ' Marks the built-in report path as active before the count and grid fill run.
            IsBuiltinReportsSelected = True
            ' ServerTable is set by every tab branch; this count decides whether the server
            ' already has data for the tab.
            query = "select count(*) from " & ServerTable & " where [Server name] = " & database.Quotes(_serverName)
            If database.NumberOfRecords(query, _DotNetMDBName) = 0 Then

                ' A fresh status updater is created and isCanceled cleared so a cancel from an
                ' earlier run does not carry over. The field is dropped once StartProcess returns.
                Me.processStatusUpdater = New ProcessStatusUpdater(True)
                isCanceled = False
                Me.processStatusUpdater.StartProcess(activeForm, "", Nothing)
                If Me.processStatusUpdater IsNot Nothing Then
                    Me.processStatusUpdater = Nothing
                End If
            End If
            ' The grid is filled from _DotNetMDBName whatever the count was, using the query built
            ' above.
            database.ReadRecord(_currentQuery, datagrid, _DotNetMDBName, False, False)
            temp1 = _currentQuery
            ' InStr and Mid are both 1-based, so this keeps the text from "where" to the end.
            ' Example: "select Distinct [A] from tblX where [Server name] = S" becomes "where
            ' [Server name] = S".
            temp1 = Strings.Mid(temp1, Strings.InStr(temp1, "where"))
            advancedFilterWhereClause = temp1
            resultQuery = _currentQuery
            currentDB = _DotNetMDBName
            DisplayASPdotNETVirtualDirectoriesforBuiltinReports = True
        Catch ex As Exception
            ' Logged under the "WebSites" category with this method's name, so the returned value
            ' stays False.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Pelvera.Office.Application.UI.UIManagement.LockWindowUpdate(IntPtr.Zero)
        Finally
            ' Runs on success and failure alike. Clearing activeForm only affects the local copy,
            ' since it is passed ByVal.
            Me.processStatusUpdater = Nothing
            database = Nothing
            activeForm = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Raised by the status updater while it runs. The user's answer sets both cancel flags, and
    ''' answering No clears them so an earlier Yes does not stick.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel

        If MsgBox("Do you want to cancel this operation? ", MsgBoxStyle.YesNo + MsgBoxStyle.Question, Product.ShortName) = MsgBoxResult.Yes Then
            isCanceled = True
            Me._isCanceledCustomReports = True
        Else
            isCanceled = False
            Me._isCanceledCustomReports = False
        End If

    End Sub

    ''' <summary>
    ''' Precedence is power export first, then comparison mode, then the normal application path.
    ''' Example: with neither mode on and MDBName "X.mdb", _mdbPath becomes _applicationPath &amp;
    ''' "\X.mdb".
    ''' </summary>
    Private Sub setMDBPath(ByVal MDBName As String, Optional ByVal isComparisonforBaselineSite As Boolean = False, Optional ByVal isComparisonforCompareSite As Boolean = False)
        Try
            If ISPowerExport Then
                _mdbPath = _applicationPathforPowerExport & "\" & MDBName
            Else
                ' In comparison mode the baseline flag wins over the compare flag; if neither is
                ' set, _mdbPath keeps its previous value.
                If IsComparisonReports Then
                    If isComparisonforBaselineSite Then
                        _mdbPath = _referenceapplicationPathforComparisonReports & "\" & MDBName
                    Else
                        If isComparisonforCompareSite Then
                            _mdbPath = _compareapplicationPathforComparisonReports & "\" & MDBName
                        End If
                    End If
                Else
                    _mdbPath = _applicationPath & "\" & MDBName
                End If
            End If
        Catch ex As Exception
            ' Errors are logged under "Database", and _mdbPath is left as it was.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub


    Public Function GetSelectedProperties(ByVal imageKey As String, ByVal websitesetting As Boolean, ByVal dotNetSetting As Boolean, ByVal builtinReportSelected As Boolean, Optional ByVal selectedWebSiteID As String = "", Optional ByVal isGroupNameSelected As Boolean = False, Optional ByVal groupName As String = "", Optional ByVal isGroupLevel As Boolean = False) As Boolean
        'To get the selected property,that means,which icon is clicked in the
        'treeview control for eg:virtual directory,SOM Properties,virtual server etc.
        'Input Parameters:
        'imageKey - The imagekey of the icon,which is clicked in the treeview control.
        'webSiteSetting - used to be a boolean to find whether the property is pertinent to website or not. 
        'dotNetSetting - used to be a boolean to find whether the property is pertinent to dotNet website or not, 
        Try
            ' Only copies the arguments into class fields; the selection takes effect when other
            ' members of the class read those fields.
            TreeviewImageKey = imageKey
            _webSiteSetting = websitesetting
            _dotNetSetting = dotNetSetting
            _SelectedWebsiteID = selectedWebSiteID
            IsBuiltinReportsSelected = builtinReportSelected
            _isgroupNameSelected = isGroupNameSelected
            _groupName = groupName
            _isGroupLevel = isGroupLevel

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function
End Class
