Imports System.Windows.Forms
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

Public Module mVariables

#Region "Windows API Calls and Constants"
    ' This API locks the given window so that it will not update (the Office library's, without user32)
    Public Function LockWindowUpdate(ByVal hwndLock As Long) As Long
        Return -CLng(Pelvera.Office.Application.UI.UIManagement.LockWindowUpdate(New IntPtr(hwndLock)))
    End Function
#End Region 'Windows API Calls and Constants
    Public Const FILTER_OPERATOR_STARTS_WITH = "starts with"
    Public Const FILTER_OPERATOR_ENDS_WITH = "ends with"
    Public Const FILTER_OPERATOR_DOES_NOT_START_WITH = "does not start with"
    Public Const FILTER_OPERATOR_DOES_NOT_END_WITH = "does not end with"
    Public Const FILTER_OPERATOR_CONTAINS = "contains"
    Public Const FILTER_OPERATOR_DOES_NOT_CONTAIN = "does not contain"
    Public gstrEvalExportMsg As String
    Public giMaxEvalDays As Short
    Public gblnFullVersion As Boolean


#Region "Common messages for Product"
    '  Copy Rightline Displayed for all the forms
    Public Const CONTACT = "Email: support@product.example   Web: www.product.example"
    Public Const CopyRight = "Copyright © 2008-2010 Pelvera Software Systems. All Rights Reserved."

    Public Const DefaultCaption As String = "Admin Report Kit for IIS 7 (ARKIIS) v2.1"
    ' Common Message Caption used in the product
    Public Const gstrMsgCap As String = "ARKIIS"

    ' Product Name
    Public Const gstrProductLongName As String = "Admin Report Kit for IIS 7"

    ' Product Short Name
    Public Const gstrProductShortName As String = "ARKIIS"

    ' Eval Product message
    Public Const productEvalMessage As String = "This is 15-day evaluation copy of Admin Report kit for IIS 7. Please purchase the product to activate all features. Thank you for evaluating ARKIIS."

#End Region ' Common messages for Product


    Public Const VersionNumber As String = "2.1"
    ' Version Number is used in Eval-Export File. 
    Public Const PRODUCT_VERSION_NUMBER = "02.10.00"


    Public Const WEBSITESTANDARD As String = "Web Site Standard Reports"
    Public Const APPPOOLSTANDARD As String = "AppPool Standard Reports"
    Public Const APPPOOLCATEGORY As String = "Application Pools Reports"
    Public Const WEBSITECATEGORY As String = "Web Sites Reports"
    Public Const VIRTUALCATEGORY As String = "Virtual Directories Reports"
    Public Const CUSTOMCATEGORY As String = "Custom Reports"
    Public Const APPLICTIONCATEGORY As String = "Applications Reports"


    Public Const WEBSITESUBCATEGORY As String = "Web Site Settings"
    Public Const ASPSUBCATEGORY As String = "ASP.NET Settings"

    Public Const DIRECTORYPATH As Integer = 2
    Public Const SITELEVEL As Integer = 1

    Public Const REMOTESERVERLEVEL As Integer = 4
    Public Const COMPREMOTESERVERLEVEL As Integer = 3
    Public Const SERVERLEVEL As Integer = 0


    ''' <summary>
    ''' The line break is a bare carriage return, with no line feed.
    ''' </summary>
    Public Const SUMMARY As String = "Summary" & vbCr & "***********"
    Public Const REFERENCEWEBSITEFOLDER As String = "Baseline Web Site"
    Public Const REFERENCEWEBSITE As String = "Baseline Web Site"
    Public Const COMPAREWEBSITE As String = "Compare Web Sites"

    Public Const REFERENCEVIRDIR As String = "Baseline Virtual Directory"
    Public Const COMPAREVIRDIR As String = "Compare Virtual Directorie(s)"

    Public Const BASELINEDATA As String = "Baseline Data"
    Public Const COMPAREDATA As String = "Compare Data"
    Public Const TWOWEBSITES As Integer = 2

    ' ### These arrays represents the fields which are present in the tblApp table in the webSiteMDB. ###
    Public _webSiteReportsforWholeIISServer As String() = {"Site Index", "Server name"}
    Public _virDirReportsforWholeIISServer As String() = {"Server name", "Site Index", "Directory Path"}
    Public _globalDatabase As String = "IISGlobalDatabase.mdb"

    Public _webSiteMDBName As String = "WebSiteData.mdb"
    Public _DotNetMDBName As String = "WebSiteDotNetData.mdb"
    Public _webSiteVirDirMDBName As String = "WebSiteVirDirData.mdb"
    Public _BuiltinReportsMDBName As String = "BuiltinReportsMDB.mdb"
    Public _applicationWebSiteMDBName As String = "ApplicationWebSiteData.mdb"
    Public _applicationDotNetMDBName As String = "ApplicationDotNetData.mdb"

    Public _tblFavoriteWebSites As String = "tblFavoriteWebSites"
    ''' <summary>
    ''' These hold the same values as StandardReportType and BuiltinReportType, but as fields they
    ''' can be reassigned at run time.
    ''' </summary>
    Public _standardReportType As String = "0"
    Public _builtinReportType As String = "5"

    Public SELECTWEBSITES As String = "---Select Web Site(s)---"
    Public SELECTVIRDIR As String = "---Select Virtual Directorie(s)---"
    Public SELECTALL As String = "<Select all>"
    Public NOWEBSITE As String = "<No Web Site found>"
    Public NOVIRDIR As String = "<No Virtual Directories found>"
    Public NODATA As String = "No data found"
    Public NOINCLUDEDDATA As String = "No Included data"
    Public NOEXCLUDEDDATA As String = "No Excluded data"
    Public NOMODIFIEDDATA As String = "No Modified data"
    Public NODATAAVAILABLE As String = "No data is available"

    Public Const ROWHEADER As String = "Report Header"
    Public Const INVALID As Short = -1
    Public Const INVALIDMOUSECLICK As String = "1"
    Public Const StandardReportType As String = "0"
    Public Const BuiltinReportType As String = "5"
    Public Const VERTICAL As String = "Vertical"
    Public Const HORIZONTAL As String = "Horizontal"

    Public Const ADDED As String = "Included"
    Public Const DELETED As String = "Excluded"
    Public Const MODIFIED As String = "Modified"
    Public Const SELECTED As Integer = 1
    Public Const UNSELECTED As Integer = 0
    Public Const ReportCategoryValue As Integer = 0
    Public Const ReportSubcategoryValue As Integer = 1
    Public Const TopTabValue As Integer = 2
    Public Const BottomTabValue As Integer = 3
    Public Const WebsiteStandardReportsValue As Integer = 0
    Public Const BuiltinReportsValue As Integer = 5
    Public Const FilterView As String = "4"
    Public Const WebsiteView As String = "3"
    Public FILTER As String = "Filter"
    Public WEBSITES As String = "Web Sites"
    Public VIRDIR As String = "Virtual Directories "
    Public APPPOOL As String = "Application Pools"
    Public APP As String = "Applications"


    ''' <summary>
    ''' These three share the value 0, so they cannot be told apart by value.
    ''' </summary>
    Public Const WebSiteReport As Integer = 0
    Public Const VirDirReport As Integer = 0
    Public Const AppPoolreport As Integer = 0
    Public Const webSiteBuiltinReports As Integer = 0
    Public Const VirDirBuiltinReports As Integer = 1
    Public Const AppPoolBuiltinReports As Integer = 2
    ''' <summary>
    ''' Windows reserves these as device names.
    ''' </summary>
    Public Const InvalidNameCon As String = "con"
    Public Const InvalidNamelpt As String = "lpt"
    Public Const TempTaskName As String = "TempARKIIS"
    Public Const REFERENCESERVER As String = "REFERENCE SERVER"
    Public Const COMPARESERVER As String = "COMPARE SERVER"

    ' For Custom report
    Public Const WEBSITESTANDARDREPORTS As String = "Web Sites Reports"
    Public Const VIRDIRSTANDARDREPORTS As String = "Virtual Directories Reports"
    Public Const NOCUSTOMREPORTS As String = "No reports configured. Please click New to create a custom report."
    Public Const NOSERVERS As String = "No server(s) added to the list"


    Public Const DB_SITEINDEX As String = "[Site Index]"
    Public Const DB_WEBSITENAME As String = "[Web Site Name]"
    Public Const DB_DIRECTORYNAME As String = "[Directory Name]"
    Public Const DB_APPLICATIONNAME As String = "[Application Name]"
    Public Const DB_DIRECTORYPATH As String = "[Directory Path]"
    Public Const DB_APPLICATIONPOOL As String = "[Application Pool Name]"

    Public Const DB_SERVERNAME As String = "[Server name]"
    Public Const InvalidTab As Integer = -1
    Public Const StandardWebsiteReportStart As Short = 1
    Public Const StandardWebsiteReportEnd As Integer = 43

#Region "Constants"

    Public Const SELECT_ITEM As String = "---Select Field---"
    Public Const SELECT_OPERATOR As String = "---Select Operator---"
    Public Const NoFilter As String = "---No Filter---"

#End Region 'Constants

    ''' <summary>
    ''' Trailing backslashes are trimmed so a separator and a file name can be appended without
    ''' doubling it.
    ''' </summary>
    Public _applicationPath As String = Product.GetApplicationStartupPath.TrimEnd("\")

#Region "DLL Member functions"

    Public Const DB_NAME_SAVED_FILTERS_DATABASE As String = "SavedFilters.src"

#End Region

    ' This function will enclosing input string with quotes characters and also double the
    ' quote characters in the data.
    Public Function Quotes(ByVal varData As Object) As String
        ' Embedded single quotes are doubled for SQL text. For example, it's gives 'it''s'.
        Quotes = "'" & Replace(varData, "'", "''") & "'"
    End Function


    ' This function will find whether passed variable is empty or not
    Public Function ISEmpty(ByVal strName As String) As Boolean

        ' Whitespace-only text counts as empty. A Nothing argument raises an exception instead of
        ' returning True.
        If strName.Trim = "" Then
            ISEmpty = True
        Else
            ISEmpty = False
        End If
    End Function

    ' This function will open passed db (IIS Global database) and return opened database connection object
    Public Function OpenConnection(ByRef objConnection As Object, ByVal strDatabaseName As String) As Boolean
        ' Any failure, whether creating the object or opening the file, returns False. An object
        ' passed in is reused, and its Provider is overwritten with Jet 4.0.
        On Error GoTo ErrHandler
        OpenConnection = False

        If objConnection Is Nothing Then
            objConnection = CreateObject("ADODB.Connection")
        End If

        If Not objConnection Is Nothing Then
            With objConnection
                .Provider = "Microsoft.Jet.OLEDB.4.0"
                .Open(strDatabaseName)
            End With
            OpenConnection = True
            Exit Function
        End If

ErrHandler:
        OpenConnection = False
 
    End Function

    ' This function will close the passed connection
    Public Sub CloseConnection(ByRef objConnection As Object)

        On Error GoTo ErrHandler
        If objConnection Is Nothing Then Exit Sub

        ' State 1 is the ADO open state; closing a connection that is not open is skipped.
        If objConnection.State = 1 Then
            objConnection.Close()
        End If

        objConnection = Nothing

        Exit Sub
ErrHandler:
        ' Errors while closing are ignored, and the reference is still cleared.
        Resume Next
    End Sub

    Public Function ConvertANSIDateStringToDate(ByVal strANSIDate As String, Optional ByVal blnIncludeTimeInfo As Boolean = True) As Date
        ' Format of the ANSI Date string YYYYMMDDhhmmss
        ' Define our start date as 1/1/1601 then start adding the date parts to that date
        Try
            ' The date is built by adding offsets to 1 Jan 1601. For example, "20100315143005"
            ' adds 409 years, 2 months and 14 days, then 14 h 30 min 5 s, which gives 15 Mar 2010
            ' 14:30:05. A blank string returns 1 Jan 1601 00:00:00. Non-numeric or too-short text
            ' throws inside CDbl; that is logged, and the function then returns the default Date
            ' value.
            Dim dtDateValue As New Date(1601, 1, 1, 0, 0, 0)

            If Len(Trim(strANSIDate)) > 0 Then
                ' Add the year and get
                dtDateValue = DateAdd(DateInterval.Year, CDbl(Mid(strANSIDate, 1, 4)) - 1601, dtDateValue)
                dtDateValue = DateAdd(DateInterval.Month, CDbl(Mid(strANSIDate, 5, 2)) - 1, dtDateValue)
                dtDateValue = DateAdd(DateInterval.Day, CDbl(Mid(strANSIDate, 7, 2)) - 1, dtDateValue)

                ' With time info off, only the first eight characters are read.
                If blnIncludeTimeInfo Then
                    dtDateValue = DateAdd(DateInterval.Hour, CDbl(Mid(strANSIDate, 9, 2)), dtDateValue)
                    dtDateValue = DateAdd(DateInterval.Minute, CDbl(Mid(strANSIDate, 11, 2)), dtDateValue)
                    dtDateValue = DateAdd(DateInterval.Second, CDbl(Mid(strANSIDate, 13, 2)), dtDateValue)
                End If
            End If
            ConvertANSIDateStringToDate = dtDateValue
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", Reflection.MethodInfo.GetCurrentMethod().Name, Err.Description)
        End Try
    End Function

    Public Sub UpdateTableWithDefaultFieldValue(ByVal strDBName As String, ByVal strTableName As String, _
                                                ByVal strFieldName As String, ByVal varDefaultFieldValue As Object, _
                                                Optional ByVal strWhereCondition As String = "")
        On Error GoTo ErrHandler
        Dim objConnection As Object = Nothing
        Dim strSQLQuery As String

        If OpenConnection(objConnection, strDBName) Then
            'Construct the SQL statement
            If Not IsNothing(Trim(strTableName)) Then
                If Not IsNothing(Trim(strFieldName)) Then
                    If Trim(strWhereCondition) = "" Then
                        ' The value is placed into the SQL text unchanged, so text values must
                        ' already be quoted, for example by Quotes.
                        strSQLQuery = "UPDATE " & strTableName & " SET " & strFieldName & " = " & varDefaultFieldValue
                    Else
                        strSQLQuery = "UPDATE " & strTableName & " SET " & strFieldName & " = " & varDefaultFieldValue & " WHERE " & strWhereCondition
                    End If

                    objConnection.Execute(strSQLQuery, , ExecuteOptionEnum.adExecuteNoRecords)
                End If
            End If
            CloseConnection(objConnection)
        End If
CleanUp:
        If Not objConnection Is Nothing Then
            CloseConnection(objConnection)
        End If
        Exit Sub
ErrHandler:
        ' Any error jumps to CleanUp, which closes the connection and returns without reporting
        ' the error.
        Resume CleanUp
    End Sub
    Public Function FieldExists(ByVal strDBName As String, ByVal strTableName As String, _
                                 ByVal strFieldName As String) As Boolean
        On Error GoTo ErrHandler

        Dim objConnection As Object = Nothing
        Dim objRecordset As Object = Nothing

        ' Starts as True so that only the error handler below can report a missing field.
        FieldExists = True

        If Len(strDBName) = 0 Then
            Exit Function
        End If

        objRecordset = CreateObject("ADODB.Recordset")

        If OpenConnection(objConnection, strDBName) Then
            ' WHERE 1=2 returns no rows, so the query only tests whether the field and table names
            ' resolve.
            objRecordset.Open("Select " & strFieldName & " from " & strTableName & " WHERE 1=2", objConnection, _
                              CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
            CloseConnection(objConnection)
        End If
CleanUp:
        ' CloseConnection sets the reference to Nothing, so this second close runs only when an
        ' error skipped the first.
        If Not objConnection Is Nothing Then
            CloseConnection(objConnection)
        End If
        If Not objRecordset Is Nothing Then
            If objRecordset.State Then
                objRecordset.Close()
            End If
            objRecordset = Nothing
        End If
        Exit Function
ErrHandler:
        ' Only this error number turns the result to False. Any other error, or an empty database
        ' name, leaves the initial True in place, so True does not prove the column was found.
        If Err.Number = -2147217904 Then ' FieldNot Found error num for the no matching columns field
            FieldExists = False
        End If
        Resume CleanUp
    End Function
    ' Open a recordset of the given query on the given connection.
    Public Function OpenRecordSet(ByRef objRecordset As Object, ByVal strQuery As String, ByVal objConnection As Object, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenDynamic, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockPessimistic, Optional ByVal CurorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer, Optional ByVal blnVerboseMode As Boolean = True) As Boolean
        ' Returns true when recordset is opened successfully
        ' Returns false when unable to get a record set
        ' This code should display no message boxes.

        On Error GoTo ErrHandler

        ' Starts as True so that only the error handler can report failure. The defaults give a
        ' dynamic, pessimistic, server-side cursor.
        OpenRecordSet = True

        ' Assume noption of opening our Dyanamic recordset
        If objRecordset Is Nothing Then
            ' An existing recordset object is reused. Only Nothing causes a new one to be created.
            objRecordset = CreateObject("ADODB.Recordset")
        End If

        If Not objRecordset Is Nothing Then
            With objRecordset
                .LockType = LockType
                .CursorType = CursorType
                .CursorLocation = CurorLocation
                .ActiveConnection = objConnection
                .Open(strQuery)
            End With
        End If
        Exit Function
ErrHandler:
        OpenRecordSet = False
        If blnVerboseMode Then
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", Reflection.MethodInfo.GetCurrentMethod().Name, Err.Description & "   " & strQuery)
        End If
    End Function
    Public Sub CloseRecordset(ByRef objRecordset As Object, Optional ByRef blnSetNothing As Boolean = True)
        
        On Error GoTo ErrHandler
        If objRecordset Is Nothing Then Exit Sub

        If objRecordset.State = 1 Then     ' Check if recordset is Open
            objRecordset.close()
            ' If there is no select permission to the table then closing the recordset
            ' throws an error as "Cannot update, Operation must use updateable query".
            If Err.Number <> 0 Then
                ' We cancel the update here to release the table from locking.
                Call objRecordset.CancelUpdate()
            End If
        End If

        ' Pass False to keep the closed object for another OpenRecordSet call.
        If blnSetNothing Then objRecordset = Nothing

        Exit Sub
ErrHandler:
        Resume Next
    End Sub
    Public Sub MoveField(ByRef ObjListBox As CheckedListBox, ByVal MoveOperation As MoveFieldEnum, ByVal iCurrentFieldIndex As Integer)

        Dim iNewIndex As Integer
        Dim SavedSelected As Boolean
        Dim strSelectedItem As String

        Try
            If ObjListBox Is Nothing Then
                Exit Sub
            End If

            If iCurrentFieldIndex < 0 Then
                Exit Sub
            End If

            ' Moving up from index 0 or down from the last index does nothing. An index past the
            ' end is caught and logged, as is an empty selection.
            If MoveOperation = MoveFieldEnum.MoveFieldUP Then
                ' Check if the current item is not the first item in the list
                If iCurrentFieldIndex <> 0 Then

                    ' Ovbviously the new position will be the previous item's position
                    iNewIndex = iCurrentFieldIndex - 1

                    ' Obviously the new field name will be the selected item.
                    strSelectedItem = ObjListBox.SelectedItem.ToString

                    ' Save this item checked status to a variable for later use.
                    SavedSelected = ObjListBox.GetItemChecked(iCurrentFieldIndex)

                    ' Remove this item from that position.
                    ObjListBox.Items.RemoveAt(iCurrentFieldIndex)

                    ' Add this item in to the new position we calculated
                    ObjListBox.Items.Insert(iNewIndex, strSelectedItem)

                    ' Tell the list box to set the selection to the new item
                    ObjListBox.SelectedItem = ObjListBox.Items.Item(iNewIndex)

                    ' Restore the saved checked status of this item.
                    ObjListBox.SetItemChecked(iNewIndex, SavedSelected)

                End If

            ElseIf MoveOperation = MoveFieldEnum.MoveFieldDown Then
                ' We are moving down

                If iCurrentFieldIndex < (ObjListBox.Items.Count - 1) Then

                    ' Ovbviously the new position will be the next item's position
                    iNewIndex = iCurrentFieldIndex + 1

                    ' Obviously the new field name will be the selected item.
                    strSelectedItem = ObjListBox.SelectedItem.ToString

                    ' Remember the status of the selected status of the current item
                    SavedSelected = ObjListBox.GetItemChecked(iCurrentFieldIndex)

                    ' Remove this item from that position.
                    ObjListBox.Items.RemoveAt(iCurrentFieldIndex)


                    ' Add this item in to the new position we calculated
                    ObjListBox.Items.Insert(iNewIndex, strSelectedItem)

                    ' Tell the list box to set the selection to the new item
                    ObjListBox.SelectedItem = ObjListBox.Items.Item(iNewIndex)

                    ' Restore the saved checked status of this item.
                    ObjListBox.SetItemChecked(iNewIndex, SavedSelected)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
        End Try

    End Sub
    ' This function will move selected field in list box based on MoveOperation
    Public Sub MoveFieldforListBox(ByRef ObjListBox As ListBox, ByVal MoveOperation As MoveFieldEnum, ByVal iCurrentFieldIndex As Integer)
        Try
            Dim iNewIndex As Integer
            Dim strSelectedItem As String

            If ObjListBox Is Nothing Then
                Exit Sub
            End If

            If iCurrentFieldIndex < 0 Then
                Exit Sub
            End If

            If MoveOperation = MoveFieldEnum.MoveFieldUP Then
                ' Check if the current item is not the first item in the list
                If iCurrentFieldIndex <> 0 Then

                    ' Ovbviously the new position will be the previous item's position
                    iNewIndex = iCurrentFieldIndex - 1

                    ' Obviously the new field name will be the selected item.
                    strSelectedItem = ObjListBox.SelectedItem.ToString

                    ' Remove this item from that position.
                    ObjListBox.Items.RemoveAt(iCurrentFieldIndex)

                    ' Add this item in to the new position we calculated
                    ObjListBox.Items.Insert(iNewIndex, strSelectedItem)

                    ' Tell the list box to set the selection to the new item
                    ObjListBox.SelectedItem = ObjListBox.Items.Item(iNewIndex)

                End If

            ElseIf MoveOperation = MoveFieldEnum.MoveFieldDown Then
                ' We are moving down

                If iCurrentFieldIndex < (ObjListBox.Items.Count - 1) Then

                    ' Ovbviously the new position will be the next item's position
                    iNewIndex = iCurrentFieldIndex + 1

                    ' Obviously the new field name will be the selected item.
                    strSelectedItem = ObjListBox.SelectedItem.ToString



                    ' Remove this item from that position.
                    ObjListBox.Items.RemoveAt(iCurrentFieldIndex)


                    ' Add this item in to the new position we calculated
                    ObjListBox.Items.Insert(iNewIndex, strSelectedItem)

                    ' Tell the list box to set the selection to the new item
                    ObjListBox.SelectedItem = ObjListBox.Items.Item(iNewIndex)

                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    'Subfunction to test whether an item present in a ListBox based on its view value.
    Public Function IsItemPresentInList(ByRef SourceControl As Object, ByVal strItem As String, ByRef iPositionOfItemInList As Short) As Boolean

        Dim iLoopCount As Short
        Dim blnFound As Boolean
        Try
            iPositionOfItemInList = -1 ' Return value of Item position is -1 i.e. Invalid index
            IsItemPresentInList = False
            blnFound = False
            If SourceControl.Items.Count > 0 Then  ' IF any item exists in the list
                For iLoopCount = 0 To SourceControl.Items.Count - 1
                    ' This loop checks for the field being present in the list box
                    If UCase(SourceControl.Items.Item(iLoopCount).ToString()) = UCase(strItem) Then
                        blnFound = True
                        iPositionOfItemInList = iLoopCount 'return value of item position
                        Exit For
                    End If

                Next
            End If
            IsItemPresentInList = blnFound 'return if item present or not
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", Reflection.MethodInfo.GetCurrentMethod().Name, Err.Description)
        End Try
    End Function
    Public Function ConvertDateToANSIDateString(ByVal dtDateValue As Date, Optional ByVal blnIncludeTimeInfo As Boolean = True) As String

        Try
            Dim intYear As Short
            Dim intMonth As Short
            Dim intDay As Short
            Dim intHour As Short
            Dim intMinute As Short
            Dim intSecond As Short

            intYear = DateAndTime.Year(dtDateValue)
            intMonth = DateAndTime.Month(dtDateValue)
            intDay = DateAndTime.Day(dtDateValue)

            If blnIncludeTimeInfo Then
                intHour = DateAndTime.Hour(dtDateValue)
                intMinute = DateAndTime.Minute(dtDateValue)
                intSecond = DateAndTime.Second(dtDateValue)
            End If

            Dim strANSIDate As String

            ' Month, day and the time parts are padded to two digits; the year is not padded. For
            ' example, 15 Mar 2010 14:30:05 gives "20100315143005", or "20100315" without time.
            strANSIDate = Format(intYear, "####") & Format(intMonth, "0#") & Format(intDay, "0#")
            If blnIncludeTimeInfo Then
                strANSIDate = strANSIDate & Format(intHour, "0#") & _
                              Format(intMinute, "0#") & Format(intSecond, "0#")
            End If
            ConvertDateToANSIDateString = strANSIDate

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", Reflection.MethodInfo.GetCurrentMethod().Name, Err.Description)
            ConvertDateToANSIDateString = String.Empty
        End Try

    End Function
    ' Function to Delete the row from the Datagridview which contains a value
    ' datagrid as a parameter
    ' Returns nothing
    Public Function DeleteDatagridviewRows(ByVal datagrid As DataGridView) As Boolean

        Dim row As DataGridViewRow
        Dim i As Short
        i = 1
        Try
            ' Check if atleast one row present in the data grid
            If datagrid.Rows.Count - 1 >= 1 Then
                row = datagrid.Rows(i)
                ' Check if datagrid contains the particular row.
                If datagrid.Rows.Contains(row) = True Then
                    datagrid.Rows.RemoveAt(i)
                    DeleteDatagridviewRows(datagrid)
                Else
                    Exit Function
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", Reflection.MethodInfo.GetCurrentMethod().Name, Err.Description)
        End Try
    End Function
    ' Function to get the selected values from a ListBox 
    ' ListBox as a parameter
    ' Returns Arraylist
    Public Function GetSelectedValuesusingListBox(ByVal lstBox As CheckedListBox) As ArrayList
        Dim i As Short
        Dim selected As Boolean = False
        Dim aryServers As New ArrayList

        Try
            ' Get the selected items from the ListBox
            For i = 0 To lstBox.Items.Count - 1
                selected = lstBox.GetItemChecked(i)
                If selected = True Then
                    ' The "<Select all>" entry is left out even when it is checked.
                    If Not (lstBox.Items(i) = SELECTALL) Then
                        aryServers.Add(lstBox.Items(i))
                    End If
                End If
            Next
            Return aryServers
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", Reflection.MethodInfo.GetCurrentMethod().Name, Err.Description)
            Return aryServers
        Finally
            aryServers = Nothing
        End Try
    End Function
    ' Function to Select all items or deselect in the ListBox
    ' ListBox,SelectAll Boolean as a parameter
    ' Returns nothing
    Public Sub SetSelected(ByRef ListBox As Object, ByRef blnSelect As Boolean)
        Dim i As Short
        Try
            ' Select all items or deselect all items in the ListBox
            For i = 0 To ListBox.items.count - 1
                ListBox.SetItemChecked(i, blnSelect)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", Reflection.MethodInfo.GetCurrentMethod().Name, Err.Description)
        End Try
    End Sub

    ' Procedure to strip the \ back slash in front 
    Public Function StripStartTags(ByVal item As String) As String

        Try
            Dim index As Integer

            ' The test uses the trimmed text, but IndexOf runs on the original string. "  \site"
            ' gives "site". Only one slash is removed, so "\\a" gives "\a".
            If item.Trim.StartsWith("\") Then
                index = item.IndexOf("\")
                If index >= 0 Then
                    item = item.Substring(index + 1)
                End If
                ' Remove for app pool 
            ElseIf item.Trim.StartsWith("/") Then
                index = item.IndexOf("/")
                If index >= 0 Then
                    item = item.Substring(index + 1)
                End If

            End If

            StripStartTags = item

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            StripStartTags = item

        End Try

    End Function

    Public Function StripStartforVirDir(ByVal item As String) As String
        Dim iIndex As Integer
        Dim strArr() As String = Nothing

        Try
            If item.Trim.StartsWith("\") Then
                iIndex = item.IndexOf("\")
                If iIndex >= 0 Then
                    ' Substring(index + 2) drops the leading backslash and also the character
                    ' after it.
                    item = item.Substring(iIndex + 2)
                End If
            End If


            If item.Contains("\") Then
                strArr = item.Split("\")
                Dim loopcounter As Integer
                For loopcounter = 0 To 0
                    ' The loop runs once. Replace removes every occurrence of the first segment
                    ' followed by a backslash, not only the leading one. For example,
                    ' "Site\App\Dir" gives "App\Dir".
                    item = item.Replace(strArr(loopcounter) & "\", "")
                Next
            End If
            StripStartforVirDir = item
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            StripStartforVirDir = item
        End Try

    End Function

    ' Function to strip the \ back slash and site name in front 
    Public Function StripStartTagsforWebSiteorVirtualDir(ByVal item As String) As String
        Try
            Dim index As Integer

            If item.Trim.StartsWith("\") Then
                index = item.IndexOf("\")
                If index >= 0 Then
                    item = item.Substring(index + 1)
                End If
                ' Remove the (Position-name-count)
                index = item.IndexOf("-")
                If index >= 0 Then
                    item = item.Substring(index + 1)
                End If
                ' Remove for app pool 
            ElseIf item.Trim.StartsWith("/") Then
                index = item.IndexOf("/")
                If index >= 0 Then
                    item = item.Substring(index + 1)
                End If
                index = item.IndexOf("-")
                If index >= 0 Then
                    item = item.Substring(index + 1)
                End If
                ' Remove the (Position) if not start with "\"
            ElseIf item.Trim.Contains("-") Then
                index = item.IndexOf("-")
                If index >= 0 Then
                    item = item.Substring(index + 1)
                End If
            End If
            StripStartTagsforWebSiteorVirtualDir = item

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            StripStartTagsforWebSiteorVirtualDir = item

        End Try

    End Function
    ' Function to check all the child Nodes of treeview checked 
    ' It takes in TreeNode as parameter
    ' It check all the child nodes and depending on the parent 
    ' node checked or uncheck it checks all the child nodes
    ' It returns nothing
    Public Sub CheckAllChildNodes(ByVal treeNode As TreeNode, ByVal nodeChecked As Boolean)
        Dim node As TreeNode

        Try
            Cursor.Current = Cursors.WaitCursor
            ' Each assignment to Checked raises the TreeView check events, so a handler that calls
            ' back here is re-entered once per node.
            For Each node In treeNode.Nodes

                ' If the current node has child nodes, call the CheckAllChildsNodes method recursively.
                node.Checked = nodeChecked
                If node.Nodes.Count > 0 Then
                    ' If the current node is checked, check all the child nodes
                    CheckAllChildNodes(node, nodeChecked)
                End If
            Next
            ' The cursor is restored both here and in the Catch, so an error does not leave the
            ' wait cursor showing.
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ' Function to expand all the parent node when child node checked or expanded. 
    ' It takes checkedNode as parameter
    ' Function return boolean value
    Public Function GetAllChildNodesselected(ByVal checkednode As TreeNode) As Boolean

        Dim node As TreeNode
        Dim blnalertmessage As Boolean = False

        Try
            Cursor.Current = Cursors.WaitCursor

            ' If the checkednode contains nodes then  
            If checkednode.GetNodeCount(True) <> 0 Then
                For Each node In checkednode.Nodes

                    ' If any of the chileNode are not selected then don't change parent node checked value
                    If node.Checked = False Then
                        blnalertmessage = True
                    End If

                Next

                If blnalertmessage = True Then
                    checkednode.Checked = False
                    ' Level 0 is a root node, which has no Parent, so the upward walk stops there.
                    If checkednode.Level <> 0 Then
                        ' Change parent node when its child node valued changed.
                        If checkednode.Parent.GetNodeCount(True) <> 0 Then
                            checkednode.Parent.Checked = False
                            GetAllChildNodesselected(checkednode.Parent)
                        End If
                    End If
                Else
                    checkednode.Checked = True
                    ' Change parent node when its child node valued changed.
                    If checkednode.Level <> 0 Then
                        If checkednode.Parent.GetNodeCount(True) <> 0 Then
                            checkednode.Parent.Checked = True
                            GetAllChildNodesselected(checkednode.Parent)
                        End If
                    End If
                End If
            End If

            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("mVariables", Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default

        End Try
    End Function
    Private Sub AddVerticalEdge(ByVal rowCount As Integer, ByVal datagridView As DataGridView)
        Try

            Dim i As Integer = rowCount

            ' Sets the divider height of the row
            Dim row As DataGridViewRow = datagridView.Rows(i)
            row.DividerHeight = 2

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Public Sub SelectedRowPaint(ByVal DataGridView As DataGridView, ByVal ColumnIndex As Integer, ByVal e As DataGridViewCellPaintingEventArgs, ByVal isAddVerticalEdge As Boolean)
        ' Any error in painting, such as a cell whose value is Nothing, skips that statement and
        ' carries on with the next.
        On Error Resume Next

        ' Merges runs of equal values in one column. Text is drawn only on the first row of a run,
        ' and a bottom line only where the next row differs. For example, the values A, A, B give
        ' A on row 0, no line between rows 0 and 1, a line under row 1, and B on row 2.
        If e.ColumnIndex = ColumnIndex AndAlso e.RowIndex <> -1 Then

            Dim BackColorBrush As Brush
            Using GridColorBrush As Brush = New SolidBrush(DataGridView.GridColor)

                BackColorBrush = New SolidBrush(e.CellStyle.BackColor)
                Using (BackColorBrush)
                    ' Erase the cell.
                    Using gridLinePen As New Pen(GridColorBrush)
                        e.Graphics.FillRectangle(BackColorBrush, e.CellBounds)
                        ' Draw the bottom grid line for the cell.

                        If e.RowIndex < DataGridView.Rows.Count - 1 AndAlso DataGridView.Rows(e.RowIndex + 1).Cells(ColumnIndex).Value.ToString <> e.Value.ToString() Then

                            e.Graphics.DrawLine(gridLinePen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                        End If
                        ' Draw the right grid line for the cell.
                        e.Graphics.DrawLine(gridLinePen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom)

                        ' Draw the inherited content for the cell.
                        If Not e.Value Is Nothing Then
                            If e.RowIndex > 0 AndAlso DataGridView.Rows(e.RowIndex - 1).Cells(ColumnIndex).Value.ToString = e.Value.ToString Then
                            Else
                                Dim f As New Font("Tahoma", 8.5)

                                e.Graphics.DrawString(e.Value, f, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                            End If
                        End If

                        ' Mark the event as handled, so the control's native paint logic is not executed.
                        e.Handled = True
                    End Using

                End Using
            End Using

        End If

    End Sub
#Region "Enums"


    ''' <summary>
    ''' The values are not contiguous. ReportTypeUnknown takes INVALID (-1), and the builtin value 5
    ''' matches BuiltinReportsValue and _builtinReportType.
    ''' </summary>
    Public Enum ReportTypeEnum
        ReportTypeUnknown = INVALID                           ' Undefined
        ReportTypeWebSiteStandardReport = 0                   ' WebSite Standard Report
        ReportTypeObjectReport = 1                            ' Object report (Data)
        ReportTypeCustomReport = 3                            ' Custom report
        ReportTypeObjectBasedForestReport = 4                 ' Object-based Configuration generated report
        ReportTypeObjectBasedStandardPowerExport = 10         ' Standard PowerExport report
        ReportTypeObjectBasedBuiltinPowerExport = 50          ' Orphaned object report
        ReportTypeObjectBasedBuiltinReport = 5                ' Builtin object reports
    End Enum

    Public Enum FilterModeEnum
        FilterModeNew = 1
    End Enum

    ''' <summary>
    ''' These values must match ADO's own numbers, because they are passed straight to late-bound
    ''' ADO objects.
    ''' </summary>
    Public Enum CursorTypeEnum
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum CursorLocationEnum
        adUseServer = 2
        adUseClient = 3
    End Enum

    Public Enum LockTypeEnum
        adLockReadOnly = 1
        adLockPessimistic = 2
        adLockOptimistic = 3
        adLockBatchOptimistic = 4
    End Enum

    Public Enum ExecuteOptionEnum
        adAsyncExecute = 16
        adAsyncFetch = 32
        adAsyncFetchNonBlocking = 64
        adExecuteNoRecords = 128
        adExecuteStream = 1024
    End Enum

    Public Enum MoveFieldEnum
        MoveFieldUP = 0
        MoveFieldDown = 1
    End Enum

#End Region ' Enums

End Module
