' Fills combo boxes used to build saved report filters, and checks filter inputs and existing
' saved filters against Jet databases through late-bound ADO objects, which Option Strict Off
' allows to compile. LoadFieldValuesToCombo builds a SELECT DISTINCT query whose WHERE clause
' depends on which MDI child form is active and which level flags that form has set, then loads
' the non-null values of the first column. LoadFilterOperatorsToCombo chooses an operator list
' from the field type. Both combo loaders first call IsValidFilterInput, which reads module-level
' path, database and table names and shows a message box on the first problem it finds.
' IsFilterExists wraps IsSavedFilterExists to look up a filter name in tblSavedFilters, and
' GetTableNameForFilter reads a table name from tblSavedFilterColumnsList.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement
Imports Pelvera.ReportViewer.Manager.Control
Imports Pelvera.Office.Application.Logging

Partial Public Class SavedFilter

#Region " Declarations "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns True when the query ran and its recordset opened, even if no rows came back.
    ''' strFieldName and serverNameChanged are inserted into the SQL as written, so any brackets
    ''' they need are already part of the caller's strings.
    ''' </summary>
    Public Function LoadFieldValuesToCombo(ByRef objCombo As ComboBox, ByRef strFieldName As String, ByVal serverNameChanged As String) As Boolean

        ' Errors do not abort the method; the only place Err is inspected is right after Execute,
        ' which is why Err.Clear runs just before that call.
        On Error Resume Next

        Dim objRS As Object
        Dim bDataCounter As Boolean
        Dim strQuery As String
        Dim objConn As Object
        Dim frminstance As Object = MainForm.ActiveMdiChild
        Dim objDB As New DataBase

        strQuery = String.Empty
        bDataCounter = False

        'initialize function's return value
        LoadFieldValuesToCombo = False

        ' IsValidFilterInput shows its own message, and the combo keeps its old items because the
        ' Clear below has not run yet.
        If IsValidFilterInput = False Then Exit Function
        If Len(Trim(strFieldName)) = 0 Then Exit Function

        ' Do this cleanup as a good gesture
        objCombo.Items.Clear()

        ' The query shape depends on the active form's Name and its late-bound level flags. If no
        ' branch matches, or frmCustomReportsData has none of its three flags set, strQuery stays
        ' empty.
        If frminstance.Name = "frmBuiltinReportsData" Then
            ' For example, field [Status] with server column [Server Name] and server WEB01 gives:
            ' Select Distinct [Status] from <table> where [Server Name] = <quoted WEB01>.
            strQuery = "Select Distinct " & strFieldName & " from " & mstrReportTableNameChanged & " where " & serverNameChanged & " = " & objDB.Quotes(frminstance.RefreshServerName)
        ElseIf frminstance.Name = "ApplicationPools" Then
            ' At application pool level the server filter is narrowed further to the pool
            ' currently selected on the form.
            If frminstance._appPoolLevel = True Then
                strQuery = "Select Distinct " & strFieldName & " from " & mstrReportTableNameChanged & " where " & serverNameChanged & " = " & objDB.Quotes(frminstance.RefreshServerName) & " AND ([Application Pool Name] = " & objDB.Quotes(frminstance.ApplicationPoolName) & ")"
            Else
                strQuery = "Select Distinct " & strFieldName & " from " & mstrReportTableNameChanged & " where " & serverNameChanged & " = " & objDB.Quotes(frminstance.RefreshServerName)
            End If
        ElseIf frminstance.Name = "WebSites" Then
            If frminstance._SiteLevel = True Then
                strQuery = "Select Distinct " & strFieldName & " from " & mstrReportTableNameChanged & " where " & serverNameChanged & " = " & objDB.Quotes(frminstance.RefreshServerName) & " AND ([Site Index] = " & objDB.Quotes(frminstance.SiteIndex) & ")"
            ElseIf frminstance._DirectoryLevel = True Then
                ' When virtual directories are selected, only the site index narrows the query.
                ' Otherwise the directory name is matched as well.
                If frminstance.ISVirtualDirectoriesSelected = True Then
                    strQuery = "Select Distinct " & strFieldName & " from " & mstrReportTableNameChanged & " where " & serverNameChanged & " = " & objDB.Quotes(frminstance.RefreshServerName) & " AND ([Site Index] = " & objDB.Quotes(frminstance.SiteIndex) & ")"
                Else
                    strQuery = "Select Distinct " & strFieldName & " from " & mstrReportTableNameChanged & " where " & serverNameChanged & " = " & objDB.Quotes(frminstance.RefreshServerName) & " AND ([Site Index] = " & objDB.Quotes(frminstance.SiteIndex) & " AND [Directory Name] = " & objDB.Quotes(frminstance.DirectoryName) & ")"
                End If
            Else
                ' With no server chosen on the WebSites form, the query has no WHERE clause and
                ' returns distinct values from every row of the table.
                If frminstance.RefreshServerName = String.Empty Then
                    strQuery = "Select Distinct " & strFieldName & " from " & mstrReportTableNameChanged
                Else
                    strQuery = "Select Distinct " & strFieldName & " from " & mstrReportTableNameChanged & " where " & serverNameChanged & " = " & objDB.Quotes(frminstance.RefreshServerName)
                End If
            End If
        ElseIf frminstance.Name = "frmCustomReportsData" Then
            If frminstance._SiteLevel = True Then
                strQuery = "Select Distinct " & strFieldName & " from " & mstrReportTableNameChanged & " where " & serverNameChanged & " = " & objDB.Quotes(frminstance.RefreshServerName) & " AND ([Site Index] = " & objDB.Quotes(frminstance.SiteIndex) & ")"
            ElseIf frminstance._serverLevel = True Then
                strQuery = "Select Distinct " & strFieldName & " from " & mstrReportTableNameChanged & " where " & serverNameChanged & " = " & objDB.Quotes(frminstance.RefreshServerName)
            ElseIf frminstance._GroupLevel = True Then
                ' Group level takes values from all servers, so no WHERE clause is added.
                strQuery = "Select Distinct " & strFieldName & " from " & mstrReportTableNameChanged
            End If
        End If

        If Len(Trim(mstrSQLWhereClause)) Then
            If LCase(Left(mstrSQLWhereClause, 5)) = "where" Then
                strQuery = strQuery
            Else
                strQuery = strQuery
            End If
        End If

        objRS = Nothing

        ' The connection string uses the Jet OLE DB 4.0 provider against the report database file.
        ' A nonzero State means the connection opened.
        objConn = CreateObject("ADODB.Connection")
        objConn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & mstrReportDatabaseName)

        If objConn.State Then

            Err.Clear()

            objRS = objConn.Execute(strQuery)

            'Catch connection string exception and log to user defined path
            If Err.Number = 0 Then

                If objRS Is Nothing Then
                Else
                    If objRS.State Then
                        ' Only the first column is read. DBNull values are skipped, so the combo
                        ' can hold one item fewer than the number of distinct rows.
                        Do While objRS.EOF = False
                            If Not IsDBNull(objRS.Fields(0).Value) Then
                                objCombo.Items.Add(objRS.Fields(0).Value)
                            End If
                            objRS.MoveNext()
                        Loop

                        ' This is set once the loop ends, whether or not any rows were added.
                        bDataCounter = True

                        objRS.Close()
                    End If
                End If

            Else

                ' A failed Execute is logged, and the method returns False with the combo left
                ' empty.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", _
                                                                             MethodBase.GetCurrentMethod().Name, _
                                                                            Err.Description)
            End If
        End If

        LoadFieldValuesToCombo = bDataCounter

        ' objRS was already closed inside the loop branch, so the State check keeps it from being
        ' closed twice. The same holds for the connection below.
        If Not objRS Is Nothing Then
            If objRS.State Then objRS.Close()
            objRS = Nothing
        End If

        If Not objConn Is Nothing Then
            If objConn.State Then objConn.Close()
            objConn = Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns False without touching the combo when iFieldType is -1 or validation fails.
    ''' Otherwise it clears the combo, adds the operators for the type and returns True.
    ''' </summary>
    Public Function LoadFilterOperatorsToCombo(ByRef objCombo As ComboBox, ByRef iFieldType As Short) As Boolean

        Try
            LoadFilterOperatorsToCombo = False

            If iFieldType = -1 Then

                Exit Function

            ElseIf IsValidFilterInput() = False Then

                Exit Function

            Else

                objCombo.Items.Clear()

                Select Case iFieldType

                    ' All four text-like types get the same eight operators, including the word
                    ' forms that describe matching at the start, at the end or anywhere in the
                    ' value.
                    Case ARKOLEDBFieldTypes.WEBSERVER_STRING, ARKOLEDBFieldTypes.WEBSERVER_FILENAME, ARKOLEDBFieldTypes.WEBSERVER_PATH, ARKOLEDBFieldTypes.WEBSERVER_URI

                        objCombo.Items.Add("=")
                        objCombo.Items.Add("<>")
                        objCombo.Items.Add("starts with")
                        objCombo.Items.Add("does not start with")
                        objCombo.Items.Add("ends with")
                        objCombo.Items.Add("does not end with")
                        objCombo.Items.Add("contains")
                        objCombo.Items.Add("does not contain")

                    Case ARKOLEDBFieldTypes.WEBSERVER_BOOL

                        objCombo.Items.Add("=")
                        objCombo.Items.Add("<>")

                    Case ARKOLEDBFieldTypes.WEBSERVER_DATETIME

                        objCombo.Items.Add("=")
                        objCombo.Items.Add("<>")
                        objCombo.Items.Add(">")
                        objCombo.Items.Add(">=")
                        objCombo.Items.Add("<")
                        objCombo.Items.Add("<=")

                    ' Numeric types get the same six comparison operators as dates.
                    Case ARKOLEDBFieldTypes.WEBSERVER_INT, ARKOLEDBFieldTypes.WEBSERVER_LONG, ARKOLEDBFieldTypes.WEBSERVER_INTEGER

                        objCombo.Items.Add("=")
                        objCombo.Items.Add("<>")
                        objCombo.Items.Add(">")
                        objCombo.Items.Add(">=")
                        objCombo.Items.Add("<")
                        objCombo.Items.Add("<=")

                    ' Any type not listed above, including WEBSERVER_BOOL's neighbours, falls back
                    ' to equality and inequality only.
                    Case Else

                        objCombo.Items.Add("=")
                        objCombo.Items.Add("<>")

                End Select
            End If

            LoadFilterOperatorsToCombo = True

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", _
                                                                             MethodBase.GetCurrentMethod().Name, _
                                                                            Err.Description)
        End Try

    End Function

    ''' <summary>
    ''' Sends back the table name of the first matching row through strAssignedTableName, which is
    ''' Nothing when no row matches. The return value is True only if a row was read.
    ''' </summary>
    Private Function GetTableNameForFilter(ByVal strDBName As String, ByVal strFilterName As String, ByVal strLookupFieldValue As String, ByVal LookupField As SavedFilterLookupField, ByVal ReportTypeValue As mVariables.ReportTypeEnum, ByRef strAssignedTableName As String) As Boolean

        ' Any error jumps to L1, which resumes at L0 so the result is set and both objects are
        ' released.
        On Error GoTo L1

        Dim objRS As Object
        Dim objConn As Object

        objRS = Nothing
        ' The output is reset up front, so a failed or empty lookup never leaves the caller's
        ' earlier value in place.
        strAssignedTableName = Nothing

        Dim bDataCounter As Boolean

        Dim strQuery As String

        bDataCounter = False
        GetTableNameForFilter = False

        objConn = CreateObject("ADODB.Connection")
        objConn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strDBName)

        If objConn.State Then

            objRS = CreateObject("ADODB.Recordset")

            strQuery = "Select * from [tblSavedFilterColumnsList]" & " where [Filter Name] = " & Quotes(strFilterName)

            ' Any LookupField value other than these two adds no extra condition, so the query
            ' matches on filter name alone.
            If LookupField = SavedFilterLookupField.SavedFilterLookupFieldTableName Then
                strQuery = strQuery & " And [Table Name] = " & Quotes(strLookupFieldValue)
            ElseIf LookupField = SavedFilterLookupField.SavedFilterLookupFieldReportID Then
                ' The report type goes into the query as a bare integer. For example, an enum
                ' member with value 2 adds "and [Report Type] = 2".
                strQuery = strQuery & " and [Report ID] = " & Quotes(strLookupFieldValue) & " and [Report Type] = " & CInt(ReportTypeValue)
            End If


            ' 0 and 1 are the ADO constants for a forward-only cursor and read-only locking, which
            ' is enough for reading a single row.
            objRS.Open(strQuery, objConn, 0, 1)

            If objRS.State Then
                If Not objRS.EOF Then
                    strAssignedTableName = objRS("Table Name").Value
                    bDataCounter = True
                End If
                objRS.Close()
            End If

            ' The connection is closed here on the normal path. The State checks at L0 make the
            ' second close a no-op.
            objConn.Close()

        End If
L0:
        GetTableNameForFilter = bDataCounter

        If Not objRS Is Nothing Then
            If objRS.State Then objRS.Close()
            objRS = Nothing
        End If

        If Not objConn Is Nothing Then
            If objConn.State Then objConn.Close()
            objConn = Nothing
        End If
        Exit Function
L1:
        GetTableNameForFilter = False
        ' Resume clears the error. L0 then sets the result from bDataCounter, so it is False
        ' unless a row had already been read.
        Resume L0
    End Function

    ''' <summary>
    ''' Checks run in order, and the first one that fails shows its message and returns False, so
    ''' later checks are skipped. Because each combo load calls this, a bad setting brings up a
    ''' dialog on every load attempt.
    ''' </summary>
    Private Function IsValidFilterInput() As Boolean

        Try
            IsValidFilterInput = False

            If Len(Trim(mstrAppPath)) = 0 Then
                MsgBox("App path cannot be empty.", MsgBoxStyle.Exclamation, MsgBoxCaption)
                Exit Function
            End If

            If Len(Trim(mstrReportDatabaseName)) = 0 Then
                MsgBox("Database name cannot be empty.", MsgBoxStyle.Exclamation, MsgBoxCaption)
                Exit Function
            End If

            If Len(Trim(mstrReportTableName)) = 0 Then
                MsgBox("Table name cannot be empty.", MsgBoxStyle.Exclamation, MsgBoxCaption)
                Exit Function
            End If

            ' Dir returns an empty string when no file matches. The ReadOnly, Hidden and System
            ' attributes let files with those flags count as found.
            If Len(Dir(mstrReportDatabaseName, FileAttribute.ReadOnly Or FileAttribute.Hidden Or FileAttribute.System)) = 0 Then
                MsgBox("The report database " & mstrReportDatabaseName & " was not found.", MsgBoxStyle.Exclamation, MsgBoxCaption)
                Exit Function
            End If

            IsValidFilterInput = True

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", _
                                                                             MethodBase.GetCurrentMethod().Name, _
                                                                            Err.Description)
        End Try

    End Function

    ''' <summary>
    ''' Looks in the saved-filter database under the current path and warns the user when the name
    ''' is taken. An exception here leaves the result False.
    ''' </summary>
    Public Function IsFilterExists(ByVal strSavedFilterName As String, ByVal strLookupFieldValue As String, ByVal LookupField As SavedFilterLookupField, ByVal ReportTypeValue As mVariables.ReportTypeEnum) As Boolean
        Try
            Dim bIsFilterExists As Boolean

            ' IsSavedFilterExists returns True on its own errors, so a database failure also
            ' brings up the "already exists" message.
            bIsFilterExists = IsSavedFilterExists(CurrentPath(SAVED_FILTER_DATABASE_NAME), strSavedFilterName, strLookupFieldValue, LookupField, ReportTypeValue)

            If bIsFilterExists Then

                MsgBox("A saved filter called " & Quotes(strSavedFilterName) & " already exists.", MsgBoxStyle.Exclamation, MsgBoxCaption)

            End If

            IsFilterExists = bIsFilterExists

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", _
                                                                             MethodBase.GetCurrentMethod().Name, _
                                                                            Err.Description)
        End Try
    End Function

    Private Function IsSavedFilterExists(ByVal strDBName As String, ByVal strSavedFilterName As String, ByVal strLookupFieldValue As String, ByVal LookupField As SavedFilterLookupField, ByVal ReportType As mVariables.ReportTypeEnum) As Boolean
        On Error GoTo L0

        Dim strLookupField As String = String.Empty
        Dim strQuery As String
        Dim bSavedFilterExists As Boolean

        bSavedFilterExists = False
        IsSavedFilterExists = False

        ' For other LookupField values strLookupField stays empty, and only the filter name is
        ' matched.
        If LookupField = SavedFilterLookupField.SavedFilterLookupFieldTableName Then
            strLookupField = " and [Table Name] = " & Quotes(strLookupFieldValue)
        ElseIf LookupField = SavedFilterLookupField.SavedFilterLookupFieldReportID Then
            If MainForm.IsPowerExport = False Then
                strLookupField = " and [Report ID] = " & Quotes(strLookupFieldValue) & " and [Report Type] = " & CInt(ReportType)
            Else
                strLookupField = " and [Report ID] = " & Quotes(strLookupFieldValue) & " and [Report Type] = " & CInt(ReportType)
            End If
        End If

        ' For example, filter Errors looked up by table tblLog gives: Select [Filter Name] from
        ' tblSavedFilters where [Filter Name] = <quoted Errors> and [Table Name] = <quoted
        ' tblLog>.
        strQuery = "Select [Filter Name] from tblSavedFilters where [Filter Name] = " & Quotes(strSavedFilterName)
        strQuery = strQuery & strLookupField

        ' HasData runs the query against strDBName, and its result becomes the answer.
        bSavedFilterExists = HasData(strQuery, strDBName)
        IsSavedFilterExists = bSavedFilterExists

        Exit Function

L0:
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", _
                                                                             MethodBase.GetCurrentMethod().Name, _
                                                                            Err.Description)

        ' After logging, a failed check is reported as an existing filter rather than a free name.
        IsSavedFilterExists = True

    End Function

#End Region

End Class
