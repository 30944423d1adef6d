' Builds SQL filter conditions, fills a TreeView with favorite web-site groups from an OLE DB
' database, writes a DataGridView out as an HTML report, and inserts favorite web-site rows. The
' tree method makes two calls for each group, IsGroupNameDataEmpty and NumberOfRecords, and each
' call opens its own connection to the same database file named by _globalDatabase. The HTML
' export remembers the last written first- and second-column values in the fields
' _headerWebsiteValue and _headerProperties, and resets both on entry, so it can blank out
' repeated values. Each data and report method catches its exceptions, logs them through ErrorLog,
' and returns a failure value (False or String.Empty) instead of throwing.
Imports System.Data.OleDb
Imports System.Xml.Schema
Imports System.Xml.XPath
Imports System.Reflection
Imports System.Drawing
Imports System.Windows.Forms
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports System.Security.Permissions

Partial Public Class DataBase
    Implements IDisposable


    ''' <summary>
    ''' Turns a field name, an operator and a user value into one SQL condition string. Pattern
    ''' operators wrap the value in wildcards and quotes, and any other operator treats the value as
    ''' a number. On any exception the error is logged and String.Empty is returned, so callers
    ''' should read an empty result as no usable condition.
    ''' </summary>
    Public Function PrepareFilterConditionforNumeric(ByVal strFieldName As String, ByVal strOperator As String, ByVal strSearchCondition As String) As String
        Dim strResultCondition As String
        Dim strTempSearchCondition As String
        Try
            PrepareFilterConditionforNumeric = Nothing
            ' A value made only of spaces is treated as empty, so a pattern operator then matches
            ' on wildcards alone; for example, contains with "  " gives the pattern "%%".
            If Len(Trim(strSearchCondition)) = 0 Then
                strSearchCondition = String.Empty
            End If
            strResultCondition = strSearchCondition
            Select Case strOperator
                Case "like", "not like"
                    ' Shell-style wildcards are turned into SQL ones: * becomes % and ? becomes _,
                    ' so "ab*c?" becomes the pattern "ab%c_".
                    strTempSearchCondition = Replace(strSearchCondition, "*", "%")
                    strTempSearchCondition = Replace(strTempSearchCondition, "?", "_")
                    strResultCondition = strFieldName & Space(1) & strOperator & Quotes(strTempSearchCondition)
                Case FILTER_OPERATOR_STARTS_WITH
                    ' For example, field Name, "starts with" and "ab" give "Name like 'ab%'".
                    strTempSearchCondition = strSearchCondition & "%"
                    strResultCondition = strFieldName & " like " & Quotes(strTempSearchCondition)
                ' Builds the same trailing-% pattern as starts with, but negated with not like.
                Case FILTER_OPERATOR_DOES_NOT_START_WITH
                    strTempSearchCondition = strSearchCondition & "%"
                    strResultCondition = strFieldName & " not like " & Quotes(strTempSearchCondition)
                ' Here the % goes in front, so "ab" gives the pattern "%ab", which matches values
                ' that end in ab.
                Case FILTER_OPERATOR_ENDS_WITH
                    strResultCondition = strFieldName & " like " & Quotes("%" & strSearchCondition)
                Case FILTER_OPERATOR_DOES_NOT_END_WITH
                    strResultCondition = strFieldName & " not like " & Quotes("%" & strSearchCondition)
                ' The value is wrapped on both sides, so "ab" gives "%ab%" and matches it anywhere
                ' in the field.
                Case FILTER_OPERATOR_CONTAINS
                    strResultCondition = strFieldName & " like " & Quotes("%" & strSearchCondition & "%")
                Case FILTER_OPERATOR_DOES_NOT_CONTAIN
                    strResultCondition = strFieldName & " not like " & Quotes("%" & strSearchCondition & "%")
                Case Else
                    ' Any other operator is joined directly to the value, written as a number, so the
                    ' caller controls spacing. For example, "Name", "=" and "5" give "Name =5"; a
                    ' value that is no number, such as "5 or 6", gives String.Empty.
                    strResultCondition = strFieldName & Space(1) & strOperator & Double.Parse(strSearchCondition, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
            End Select
            PrepareFilterConditionforNumeric = strResultCondition
        Catch ex As Exception
            ' The entry is logged under the SavedFilters source, and the text comes from
            ' Err.Description, the VB error text for the caught exception.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", MethodBase.GetCurrentMethod().Name, Err.Description)
            PrepareFilterConditionforNumeric = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Follows the standard dispose pattern: the overridable Dispose(Boolean) does the cleanup, and
    ''' finalization is suppressed because cleanup has already run.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' This is an empty hook; derived classes can override it to release their own resources when
    ''' disposing is True.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
    End Sub
    ''' <summary>
    ''' Fills favoriteTreeview with one top-level node per row returned by query. For each group it
    ''' first runs webSiteQuery, filtered on [Group Name], to check whether fieldName is blank. If
    ''' it is not blank, it runs webSiteCountQuery to count the group's sites. The function returns
    ''' True when the connection opened and the loop finished. If the connection fails or an
    ''' exception occurs, the function value is never assigned, so the result is False.
    ''' </summary>
    Public Function EnumerateFavoritesGroupsforListView(ByVal query As String, ByVal webSiteQuery As String, ByVal webSiteCountQuery As String, ByVal fieldName As String, ByVal emptyString As String, ByVal favoriteTreeview As TreeView) As Boolean
        ' Lets pending window messages run before the database work starts.
        System.Windows.Forms.Application.DoEvents()
        Dim oConn As OleDbConnection = Nothing
        Dim ResultAdapter As OleDbDataAdapter = Nothing
        Dim databasePath As String = String.Empty
        Dim ResultDs As DataSet = Nothing
        Dim strEnumval As String
        Dim itmNode As TreeNode
        Dim numOfRecords As Long
        Dim GetRecord As Object = Nothing
        Dim GetValue As Object = Nothing
        Dim isEmptyValue As Boolean
        isEmptyValue = False
        Dim linkQuery As String = String.Empty
        Dim IsGroupUsed As Boolean = False
        ' The file name in _globalDatabase is joined to the startup folder, and any trailing
        ' backslash is trimmed first so that exactly one separator is used.
        databasePath = Product.GetApplicationStartupPath().TrimEnd("\"c) & "\" & _globalDatabase
        Try
            If OpenConnection(oConn, databasePath) Then
                ResultAdapter = New OleDbDataAdapter(query, oConn)
                ResultDs = New DataSet
                ResultAdapter.Fill(ResultDs, "ResultTable")
                ' Existing nodes are removed only after Fill has succeeded, so an error while
                ' querying leaves the old tree in place.
                favoriteTreeview.Nodes.Clear()
                For Each GetRecord In ResultDs.Tables(0).Rows
                    ' Only the first column is read: the Exit For at the end of the body leaves
                    ' the column loop after one pass, so each row yields exactly one node.
                    For Each GetValue In ResultDs.Tables(0).Columns
                        strEnumval = GetRecord(GetValue).ToString()
                        ' Every row must have a Use this Group column, because its value chooses
                        ' the node image below.
                        IsGroupUsed = CBool(GetRecord("Use this Group"))
                        linkQuery = webSiteQuery & " where [Group Name] = " & Quotes(strEnumval)
                        ' An empty group gets emptyString appended instead of a count; for
                        ' example, with emptyString set to "(empty)", group "Sales" shows as
                        ' "Sales (empty)".
                        If IsGroupNameDataEmpty(linkQuery, fieldName, _globalDatabase) Then
                            strEnumval = strEnumval & " " & emptyString
                            isEmptyValue = True
                        Else
                            linkQuery = webSiteCountQuery & " where [Group Name] = " & Quotes(strEnumval)
                            numOfRecords = NumberOfRecords(linkQuery, _globalDatabase)
                            ' For example, group "Sales" with 3 sites gives the node text "Sales
                            ' (3)".
                            strEnumval = strEnumval & " (" & CStr(numOfRecords) & ")"
                        End If
                        ' The display text, including its count or empty suffix, is also used as
                        ' the node key.
                        itmNode = favoriteTreeview.Nodes.Add(strEnumval, strEnumval)
                        If IsGroupUsed Then
                            itmNode.ImageKey = "GARight"
                            itmNode.SelectedImageKey = "GARight"
                        Else
                            itmNode.ImageKey = "group"
                            itmNode.SelectedImageKey = "group"
                        End If

                        ' An empty group is shown in red and gets no child. The flag is cleared
                        ' here so the next row starts unmarked.
                        If (isEmptyValue) Then
                            itmNode.ForeColor = System.Drawing.Color.Red
                            isEmptyValue = False
                        Else
                            ' A non-empty group gets a placeholder child keyed Loading, so the
                            ' node shows as expandable even though no site nodes are added here.
                            itmNode.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")
                        End If
                        Exit For
                    Next
                Next
                EnumerateFavoritesGroupsforListView = True
                ' This is called with IntPtr.Zero on the success path and again in the catch. If
                ' the connection fails to open, neither call runs.
                UIManagement.LockWindowUpdate(IntPtr.Zero)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", "EnumerateFavoritesGroupsforListView", ex.Message)
            UIManagement.LockWindowUpdate(IntPtr.Zero)
            itmNode = Nothing
        Finally
            ' The connection is closed on every path, and the adapter and DataSet are disposed
            ' only if they were created.
            CloseConnection(oConn)
            If (Not ResultAdapter Is Nothing) Then
                ResultAdapter.Dispose()
                ResultAdapter = Nothing
            End If
            If (Not ResultDs Is Nothing) Then
                ResultDs.Dispose()
                ResultDs = Nothing
            End If
            itmNode = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs query and reports whether fieldName is blank or contains only spaces. Each row
    ''' overwrites the result, so only the last row decides. No rows, a connection that does not
    ''' open, or any exception all give False. CStr on a DBNull field throws, and that exception is
    ''' caught, so a DBNull field also gives False.
    ''' </summary>
    Public Function IsGroupNameDataEmpty(ByVal query As String, ByVal fieldName As String, ByVal mdbName As String) As Boolean
        Dim ResultAdapter As OleDbDataAdapter
        Dim dbcon As OleDbConnection
        Dim resultDS As New DataSet
        Dim getRecord As Object
        Dim strFieldValue As String
        dbcon = New OleDbConnection
        Try
            IsGroupNameDataEmpty = False
            ' mdbName is a bare file name, joined to the startup folder the same way as in
            ' EnumerateFavoritesGroupsforListView.
            Dim strMdbName As String = Product.GetApplicationStartupPath().TrimEnd("\"c) & "\" & mdbName
            If OpenConnection(dbcon, strMdbName) Then
                ResultAdapter = New OleDbDataAdapter(query, dbcon)
                ResultAdapter.Fill(resultDS, "Result Table")
                For Each getRecord In resultDS.Tables("Result Table").Rows
                    strFieldValue = CStr(getRecord(fieldName))
                    If (Not strFieldValue.Trim = String.Empty) Then
                        IsGroupNameDataEmpty = False
                    Else
                        IsGroupNameDataEmpty = True
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod().Name, ex.Message)
            IsGroupNameDataEmpty = False
        Finally
            CloseConnection(dbcon)
            dbcon = Nothing
            ResultAdapter = Nothing
            If (Not resultDS Is Nothing) Then
                resultDS.Dispose()
                resultDS = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Writes the visible rows of datagridViewer to filePath as an HTML report through VB file
    ''' number 1. It returns filePath on success and String.Empty on any error. isPreview only
    ''' suppresses the success message box; the file is written either way.
    ''' </summary>
    Public Function ShowExportandPreview(ByVal filePath As String, ByVal reportName As String, ByVal reportCategory As String, ByVal comparisonReportCategory As String, ByVal showCategory As String, ByVal datagridViewer As DataGridView, Optional ByVal isPreview As Boolean = False) As String
        ' The timestamp is taken once and written into the header through the default
        ' Date-to-string conversion, so its format follows the current culture.
        Dim DateTime As Date = Now
        Dim gridFormView As DataGridViewRow
        Dim showMessageCount As Integer
        Dim reportPath As String
        Dim websiteTempValue As String
        Dim propertyTempValue As String
        Dim datagridcolcount As Short
        Dim i As Short
        Dim j As Short

        websiteTempValue = String.Empty
        propertyTempValue = String.Empty
        _headerWebsiteValue = String.Empty
        _headerProperties = String.Empty
        Try
            reportPath = String.Empty
            ' OpenMode.Output creates or overwrites the file. Because the file number is fixed at
            ' 1, the FileClose(1) in the catch is what releases the file after an error.
            FileOpen(1, filePath, OpenMode.Output)
            PrintLine(1, "<html>")
            PrintLine(1, "  <Style>")
            PrintLine(1, "<!--")
            PrintLine(1, "Table  {Width:100%;Border-Collapse:Collapse; Outset}")
            PrintLine(1, " TH     {background-color:#d4d0c8;Border:1Px Outset}")
            PrintLine(1, " TR     {Text-Align:Left;Vertical-Align:Top;Font-Size:14;Font-Weight:regular}")
            PrintLine(1, " .Tr0    {BackGround-Color:#FFFFFF}")
            PrintLine(1, " .Tr1    {BackGround-Color:#EEEEEE}")
            PrintLine(1, "  -->")
            PrintLine(1, " </Style>")
            PrintLine(1, "<Table border=0 width=100%>")
            PrintLine(1, "<TR>")
            ' The header holds the product name and version, the export time, and then the report
            ' type, category, name and Show by value.
            PrintLine(1, "<TD align=Left Border-Right:0Px Solid;;Vertical-Align:Top;Font-Size:15><b>" & Product.FullName & " v" & Product.Version & "</b></TD>")
            PrintLine(1, "<TD align=Right Border-Right:0Px Solid;;Vertical-Align:Top;Font-Size:15>" & DateTime & "</TD>")
            PrintLine(1, "</TR>")
            PrintLine(1, "<tr><td colspan=2><hr></td></tr>")
            PrintLine(1, "<Table border=0 width=100%>")
            PrintLine(1, "<TR>")
            PrintLine(1, "<TD align=Left Border-Right:0Px Solid;;Vertical-Align:Top;Font-Size:15><b>Report Type: </b>" & comparisonReportCategory & "</TD>")
            PrintLine(1, "</TR>")
            PrintLine(1, "<TR>")
            PrintLine(1, "<TD align=Left Border-Right:0Px Solid;;Vertical-Align:Top;Font-Size:15><b>Report Category: </b>" & reportCategory & "</TD>")
            PrintLine(1, "</TR>")
            PrintLine(1, "<TR>")
            PrintLine(1, "<TD align=Left Border-Right:0Px Solid;;Vertical-Align:Top;Font-Size:15><b>Report Name: </b>" & reportName & "</TD>")
            PrintLine(1, "<TD align=Right Border-Right:0Px Solid;;Vertical-Align:Top;Font-Size:15>Show by: " & showCategory & "</TD>")
            PrintLine(1, "</TR>")
            PrintLine(1, "<TABLE BORDER=1 WIDTH=100% cellSpacing=1>")
            PrintLine(1, "<HR width=100% color=red><h5>* Differences are displayed in <Font color= Red> Red </font><Br>")
            PrintLine(1, "<THEAD>")
            PrintLine(1, "<TR>")
            ' One TH is written per grid column using its header text, so the HTML columns follow
            ' the grid's column order.
            datagridcolcount = datagridViewer.ColumnCount
            For i = 0 To (datagridcolcount - 1)
                PrintLine(1, "<TH style=background-color:Color:buttontext;border-style:outset> " & datagridViewer.Columns(i).HeaderText & " </TH>")
            Next
            PrintLine(1, "</TR>")
            PrintLine(1, "</THEAD>")
            PrintLine(1, "<TBODY>")
            ' Rows whose Visible is False are not written, but they still count toward the
            ' evaluation limit below.
            For Each gridFormView In datagridViewer.Rows
                If gridFormView.Visible = True Then
                    PrintLine(1, "<TR>")
                    ' When a row's first cell repeats the previous one, it is left blank so
                    ' consecutive rows read as one group. _headerWebsiteValue is a field, reset
                    ' at the start of each export.
                    websiteTempValue = gridFormView.Cells(0).Value
                    If websiteTempValue = _headerWebsiteValue Then
                        PrintLine(1, "<TD Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:15 style=background-color:buttonface;Color:WindowText;border-style:outset>  </TD>")
                    Else
                        PrintLine(1, "<TD Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:15 style=background-color:buttonface;Color:buttontext;border-style:outset> " & gridFormView.Cells(0).Value & " </TD>")
                        _headerWebsiteValue = gridFormView.Cells(0).Value
                    End If
                    ' For a single-column grid the second column is not written, and the j loop
                    ' starting at 2 does not run either.
                    If datagridcolcount <> 1 Then
                        ' A DBNull second cell is written blank. Otherwise, a value that repeats
                        ' the previous second-column value is blanked, unless it equals NODATA,
                        ' which is written on every row. A new value is written and stored in
                        ' _headerProperties.
                        If Not IsDBNull(gridFormView.Cells(1).Value) Then
                            ' Both branches, red and not red, apply the same repeat and NODATA
                            ' rules to the second column.
                            If (gridFormView.Cells(1).Style.ForeColor = Color.Red) Then
                                propertyTempValue = gridFormView.Cells(1).Value
                                If propertyTempValue = _headerProperties Then
                                    If propertyTempValue = NODATA Then
                                        PrintLine(1, "<TD Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:15 style=background-color:buttonface;Color:WindowText;border-style:outset>" & gridFormView.Cells(1).Value & "</Font style> </Font Family> </font></TD>")
                                    Else
                                        PrintLine(1, "<TD Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:15 style=background-color:buttonface;Color:WindowText;border-style:outset></Font style> </Font Family> </font></TD>")
                                    End If
                                Else
                                    PrintLine(1, "<TD Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:15 style=background-color:buttonface;Color:buttontext;border-style:outset>" & gridFormView.Cells(1).Value & "</Font style> </Font Family> </font></TD>")
                                    _headerProperties = gridFormView.Cells(1).Value
                                End If
                            Else
                                propertyTempValue = gridFormView.Cells(1).Value
                                If propertyTempValue = _headerProperties Then
                                    If propertyTempValue = NODATA Then
                                        PrintLine(1, "<TD Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:15 style=background-color:buttonface;Color:WindowText;border-style:outset>" & gridFormView.Cells(1).Value & "</Font style> </Font Family> </font></TD>")
                                    Else
                                        PrintLine(1, "<TD Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:15 style=background-color:buttonface;Color:WindowText;border-style:outset></Font style> </Font Family> </font></TD>")
                                    End If
                                Else
                                    PrintLine(1, "<TD Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:15 style=background-color:buttonface;Color:buttontext;border-style:outset> " & gridFormView.Cells(1).Value & " </TD>")
                                    _headerProperties = gridFormView.Cells(1).Value
                                End If
                            End If
                        Else
                            PrintLine(1, "<TD Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:15 style=background-color:buttonface;Color:WindowText;border-style:outset>  </TD>")
                        End If
                    End If
                    ' Columns from index 2 on are written one cell each. A cell whose ForeColor is
                    ' red is written in bold red, to match the legend printed above the table.
                    For j = 2 To (datagridcolcount - 1)
                        If gridFormView.Cells(j).Style.ForeColor = Color.Red Then
                            PrintLine(1, "<TD Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:15> <font color=Red> <FONT-FAMILY:Tahoma;FONT-SIZE:11PT;FONT STYLE=Bold><b> " & gridFormView.Cells(j).Value & "</b></font></TD>")
                        Else
                            PrintLine(1, "<TD Border-Right:1Px Solid;;Vertical-Align:Top;Font-Size:15> " & gridFormView.Cells(j).Value & " </TD>")
                        End If
                    Next
                    PrintLine(1, "</TR>")
                End If
                ' In evaluation builds the loop stops after ten rows: on the tenth row the counter
                ' reaches 10, 10 > 9 is true, and Exit For ends the export there.
                If Product.EvalType = EvalTypeEnum.Eval Then
                    showMessageCount += 1
                    If showMessageCount > 9 Then
                        Exit For
                    End If
                End If
            Next
            PrintLine(1, "</TR>")
            PrintLine(1, "</TBODY>")
            PrintLine(1, "</TABLE>")
            PrintLine(1, "<Br/>")
            PrintLine(1, "<Br/><Font style='width:100%;background-color:#ffeee0;text-align:center'>End of report</Font>")
            PrintLine(1, "</html>")
            ' The file is closed before reportPath is set, so a failure while closing returns
            ' String.Empty.
            FileClose(1)
            reportPath = filePath
            If isPreview = False Then
                MessageBox.Show("Report exported successfully.", Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("DataBase", MethodBase.GetCurrentMethod().Name, ex.Message)
            reportPath = String.Empty
            FileClose(1)
        End Try
        Return reportPath
    End Function

#Region " Multiple favorite WebSite "

    ''' <summary>
    ''' Inserts one row into tblFavoriteWebSites and returns True once the insert has run. The
    ''' adapter serves only as a holder for the insert command.
    ''' </summary>
    Public Function CollectFavoritesWebSites(ByVal groupName As String, ByVal groupDescription As String, ByVal serverName As String, ByVal webSiteName As String, ByVal siteIndex As String, Optional ByVal usethisGroup As Boolean = False) As Boolean
        Dim oConn As OleDbConnection = Nothing
        Dim Adap As New OleDbDataAdapter
        CollectFavoritesWebSites = False
        Try
            If (OpenConnection(oConn, _globalDatabase)) Then
                ' OLE DB binds the ? markers by position, so the parameters below must be added in
                ' the same order as the column list; their names do not affect binding.
                Adap.InsertCommand = New OleDbCommand("INSERT INTO [tblFavoriteWebSites] ([Group Name],[Group Description],[Server Name],[Web Site Name],[Site Index],[Use this Group]) VALUES (?,?,?,?,?,?)", oConn)
                Adap.InsertCommand.Parameters.Add("@Group Name", OleDbType.VarChar, 1024, "Group Name").Value = groupName
                Adap.InsertCommand.Parameters.Add("@Group Description", OleDbType.VarChar, 1024, "Group Description").Value = groupDescription
                Adap.InsertCommand.Parameters.Add("@Server Name", OleDbType.VarChar, 1024, "Server Name").Value = serverName
                Adap.InsertCommand.Parameters.Add("@Web Site Name", OleDbType.VarChar, 1024, "Web Site Name").Value = webSiteName
                Adap.InsertCommand.Parameters.Add("@Site Index", OleDbType.VarChar, 1024, "Site Index").Value = siteIndex
                ' usethisGroup is stored in Use this Group, the column that
                ' EnumerateFavoritesGroupsforListView reads to choose each group's node image.
                Adap.InsertCommand.Parameters.Add("@Use this Group", OleDbType.Boolean, 1024, "Use this Group").Value = usethisGroup
                Adap.InsertCommand.ExecuteNonQuery()
                CollectFavoritesWebSites = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", "CollectFavoritesWebSites", ex.Message)
            CollectFavoritesWebSites = False
        Finally
            ' The connection is closed on every path, including when the insert throws.
            Adap.InsertCommand = Nothing
            Adap = Nothing
            CloseConnection(oConn)
        End Try
    End Function

    ''' <summary>
    ''' Returns False at once when recordCountQuery counts no rows; otherwise it hands query to
    ''' IsGroupNameSelected with an empty last argument. groupName is passed on by reference, so any
    ''' value IsGroupNameSelected assigns reaches the caller.
    ''' </summary>
    Public Function GetGroupNamebyDefault(ByVal recordCountQuery As String, ByVal query As String, ByVal MDBName As String, ByRef groupName As String) As Boolean
        Try
            GetGroupNamebyDefault = False
            If NumberOfRecords(recordCountQuery, MDBName) = 0 Then
                GetGroupNamebyDefault = False
                Exit Function
            End If
            GetGroupNamebyDefault = IsGroupNameSelected(query, MDBName, groupName, "")
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Database", "GetGroupNamebyDefault", ex.Message)
            GetGroupNamebyDefault = False
        End Try
    End Function

#End Region

End Class
