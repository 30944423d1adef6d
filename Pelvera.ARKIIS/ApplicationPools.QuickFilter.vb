' Runs the quick-filter toolbar of the application pools MDI child form: it checks one field,
' operator and value, appends them to the active child's current query, reloads the pool grid and
' stores the condition per report in tblQuickAndAdvancedFilter. When the form is shown, it fills
' the field and operator combos, enables the saved-filter buttons and restores whichever quick or
' advanced filter was stored for the report. The Go and Clear handlers both call UpdateFilter,
' which deletes the stored rows for the report. GetFilterConditionforQuickFilterORAdvancedfilter
' rebuilds a filtered query from the stored condition for callers outside the form. The active MDI
' child is held as Object, so its CurrentQuery, ReportID and other members are bound late, at run
' time.
Imports System.Runtime.InteropServices
Imports Pelvera.Office.Application.Logging
Imports Microsoft.Web.Administration
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class ApplicationPools
    Inherits System.Windows.Forms.Form
    Implements Pelvera.ARKIIS.Common.IToolBarUpdate
    Implements Pelvera.ARKIIS.Common.IAppPoolsInfo

#Region "Controls"

#End Region

#Region "Variables"

#End Region

#Region "constants"

#End Region

#Region "Events"

    ''' <summary>
    ''' Builds two forms of the condition: QuickFilterQuery runs against the grid now, and
    ''' ConvertedFilterCondition is what gets stored. UpdateFilter must run before
    ''' InsertFilterCondition, because it deletes every stored row for the report and would
    ''' otherwise remove the row just inserted.
    ''' </summary>
    Private Sub cmdGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        Dim FieldType As String
        Dim objTabPageMDIChildArr As Object
        Dim DBase As Pelvera.ARKIIS.Common.DataBase
        Dim ConvertedFilterCondition As String
        Dim SavedFilterCondition As SavedFilter

        SavedFilterCondition = New SavedFilter()
        DBase = New Pelvera.ARKIIS.Common.DataBase
        ConvertedFilterCondition = String.Empty
        Try

            objTabPageMDIChildArr = MainForm.ActiveMdiChild
            ' Item data of -1 means the selected field entry carries no type code, so the click
            ' does nothing.
            If VB6.GetItemData(cmbSelectedField, cmbSelectedField.SelectedIndex) = -1 Then
                Exit Sub
            End If


            ' The operator combo still showing its prompt text means no operator was picked, so
            ' nothing is filtered.
            If (cmbSelectedOperators.Text = SELECT_OPERATOR) Then
                Exit Sub
            End If
            ' Any field type not listed below exits without running or saving a filter.
            FieldType = VB6.GetItemData(cmbSelectedField, cmbSelectedField.SelectedIndex)

            Select Case FieldType
                ' Type codes 200 to 203 take this path: the stored form passes the entered text
                ' through AdvancedQuotes, while PrepareFilterCondition gets the raw text.
                Case 200, 201, 202, 203

                    QuickFilterQuery = SavedFilterCondition.PrepareFilterCondition(cmbSelectedField.Text, cmbSelectedOperators.Text, txtEnteredValue.Text)
                    ConvertedFilterCondition = DBase.MakeQuickFilterCondition(cmbSelectedField.Text, cmbSelectedOperators.Text, DBase.AdvancedQuotes(txtEnteredValue.Text))
                ' These type codes need a numeric value: the trimmed text must pass IsNumeric, so
                ' "12" goes on while "12a" shows the message and leaves the handler.
                Case 11, 7, 3, 4, 5
                    Dim objcheckTextBox As Boolean
                    objcheckTextBox = True
                    If Not (IsNothing(Trim(cmbSelectedField.Text))) Then
                        objcheckTextBox = IsNumeric(Trim(txtEnteredValue.Text))
                        If Not (objcheckTextBox) Then
                            MsgBox("Specify a valid value.", MsgBoxStyle.Exclamation, "ARKIIS")
                            Exit Sub
                        End If

                    Else
                        objcheckTextBox = False
                        MsgBox("Specify a valid value.", MsgBoxStyle.Exclamation, "ARKIIS")

                    End If


                    ' In the numeric path the value goes unquoted to both condition builders.
                    QuickFilterQuery = SavedFilterCondition.PrepareFilterConditionforNumeric(cmbSelectedField.Text, cmbSelectedOperators.Text, txtEnteredValue.Text)
                    ConvertedFilterCondition = DBase.MakeQuickFilterCondition(cmbSelectedField.Text, cmbSelectedOperators.Text, txtEnteredValue.Text)
                Case Else
                    Exit Sub
            End Select

            ResultQuery = ""
            ' The filter is joined with " AND (", so the child's CurrentQuery has to end in a
            ' WHERE clause for the result to be valid SQL. For example, "... WHERE 1=1" plus
            ' "[Name] = 'x'" gives "... WHERE 1=1 AND ([Name] = 'x')".
            ResultQuery = objTabPageMDIChildArr.CurrentQuery & " AND (" & QuickFilterQuery & ")"
            ' Both buttons stay disabled while ReadRecord reloads the grid; the Catch block turns
            ' them back on if the reload throws.
            cmdGo.Enabled = False
            cmdClear.Enabled = False
            DBase.ReadRecord(ResultQuery, AppPoolDataGrid, objTabPageMDIChildArr.CurrentDBName, False, False)
            cmdGo.Enabled = True
            cmdClear.Enabled = True
            ' A quick filter and an advanced filter exclude each other, so the advanced combo is
            ' reset to NoFilter. The combined query is kept on the active child as its
            ' ResultQuery.
            cboAdvancedFilters.Text = NoFilter
            objTabPageMDIChildArr.ResultQuery = ResultQuery
            isAppliedFilter = True
            mnuFilterStatus.Text = "Filter: " + cmbSelectedField.Text + " " _
             + cmbSelectedOperators.Text + " '" + txtEnteredValue.Text + "' (Quick Filter)"
            UpdateFilter()

            ' Both Case branches fill ConvertedFilterCondition, so this guard skips the insert
            ' only when a builder returned empty text.
            If Not (ConvertedFilterCondition = String.Empty) Then
                DBase.InsertFilterCondition(objTabPageMDIChildArr.ReportID, StandardReportType, True, False, ConvertedFilterCondition, String.Empty)
            End If

        Catch ex As Exception
            cmdGo.Enabled = True
            cmdClear.Enabled = True
            ' Err.Description is the VB error object's text for the exception just caught.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Application Pools", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        Finally
            DBase = Nothing
            objTabPageMDIChildArr = Nothing
            SavedFilterCondition = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the operator list for the new field's type code and clears the value box. The prompt
    ''' is then removed and inserted again at index 0, which keeps a single prompt at the top
    ''' whether or not the loader added one.
    ''' </summary>
    Private Sub cmbSelectedField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSelectedField.SelectedIndexChanged
        Dim objtbpageSelectedchanged As Object
        Dim DBase As Pelvera.ARKIIS.Common.DataBase
        Dim sIISAuthSettings As String
        Try

            Cursor.Current = Cursors.WaitCursor
            ' For item data of -1 the operator list is left as it is, but the step that puts the
            ' prompt at the top still runs.
            If VB6.GetItemData(cmbSelectedField, cmbSelectedField.SelectedIndex) = -1 Then
            Else
                sIISAuthSettings = ""
                DBase = New Pelvera.ARKIIS.Common.DataBase
                objtbpageSelectedchanged = MainForm.ActiveMdiChild
                cmbSelectedOperators.Items.Clear()
                txtEnteredValue.Text = ""
                DBase.LoadFilterOperatorsToCombo(cmbSelectedOperators, CShort(VB6.GetItemData(cmbSelectedField, cmbSelectedField.SelectedIndex)))
            End If
            Cursor.Current = Cursors.Default
            If (cmbSelectedOperators.Items.Count > 0) Then
                cmbSelectedOperators.Items.Remove(SELECT_OPERATOR)
                cmbSelectedOperators.Items.Insert(0, SELECT_OPERATOR)
                cmbSelectedOperators.SelectedIndex = 0
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Sites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the field combo from the child's current query and shares that field list with the
    ''' child and with frmFieldListSelection. It then sets up the operators, the saved-filter
    ''' buttons and the empty-grid marker, and restores any stored filter only when the active child
    ''' is this form.
    ''' </summary>
    Private Sub ApplicationPools_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim objTabPageMDIChildArr As Object
        Dim DBase As Pelvera.ARKIIS.Common.DataBase
        Dim IsAdvancedFilterApplied As Boolean
        Dim AdvancedFilterName As String
        Dim HasSavedFilters As Boolean
        Dim IsQuickFilterApplied As Boolean
        Dim QuickFilterCondition As String
        Dim FilterValue As String
        Dim [Operator] As String
        Dim field As String
        Try
            DBase = New Pelvera.ARKIIS.Common.DataBase
            IsQuickFilterApplied = False
            IsAdvancedFilterApplied = False
            QuickFilterCondition = String.Empty
            AdvancedFilterName = String.Empty
            FilterValue = String.Empty
            [Operator] = String.Empty
            field = String.Empty
            objTabPageMDIChildArr = MainForm.ActiveMdiChild
            AllFieldName = Nothing
            AllFieldName = DBase.EnumerateFieldName(objTabPageMDIChildArr.CurrentQuery, cmbSelectedField, objTabPageMDIChildArr.TableNameforSelectedField, objTabPageMDIChildArr.CurrentDBName, "")
            objTabPageMDIChildArr.AllFieldName = AllFieldName
            frmFieldListSelection.FieldsList = objTabPageMDIChildArr.AllFieldName
            objTabPageMDIChildArr.RefreshFieldName = objTabPageMDIChildArr.AllFieldName
            ' Selects the first field as the default. If the field combo is empty, Items(0) throws
            ' and the Catch logs it, so the rest of the setup is skipped.
            cmbSelectedField.Text = Me.cmbSelectedField.Items(0).ToString
            If cmbSelectedOperators.Items.Count = 0 Then
                ' With no operators loaded yet, the list is loaded for type code 200, the same
                ' code as the text path in cmdGo_Click.
                DBase.LoadFilterOperatorsToCombo(cmbSelectedOperators, 200)
                ' Either way the prompt ends up at index 0 and shown as the current text.
                If Not (cmbSelectedOperators.Items(0) = SELECT_OPERATOR) Then
                    cmbSelectedOperators.Items.Insert(0, SELECT_OPERATOR)
                    cmbSelectedOperators.Text = Me.cmbSelectedOperators.Items(0).ToString
                Else
                    cmbSelectedOperators.Text = Me.cmbSelectedOperators.Items(0).ToString
                End If
            ElseIf Not (cmbSelectedOperators.Items(0) = SELECT_OPERATOR) Then
                cmbSelectedOperators.Items.Insert(0, SELECT_OPERATOR)
                cmbSelectedOperators.Text = Me.cmbSelectedOperators.Items(0).ToString
            End If
            ' GetAdvancedFilterName fills the advanced combo and returns whether any saved filter
            ' exists; Edit and Delete are enabled only then.
            HasSavedFilters = DBase.GetAdvancedFilterName(objTabPageMDIChildArr, cboAdvancedFilters)
            If (Not (HasSavedFilters)) Then
                Me.cmdEditFilter.Enabled = False
                Me.cmdDeleteFilter.Enabled = False
            Else
                Me.cmdEditFilter.Enabled = True
                Me.cmdDeleteFilter.Enabled = True
            End If
            ' A grid with one row and an empty first cell is treated as having no results, so that
            ' row is tinted and labelled.
            If (Me.AppPoolDataGrid.Rows.Count = 1) AndAlso (Me.AppPoolDataGrid.Rows(0).Cells(0).Value = Nothing) Then
                Me.AppPoolDataGrid.Rows(0).DefaultCellStyle.BackColor = System.Drawing.Color.Wheat
                Me.AppPoolDataGrid.Rows(0).DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Wheat
                Me.AppPoolDataGrid.Rows(0).Cells(0).Value = "No data available"
            End If

            ' Stored filters are looked up by the active child's ReportID, so they are restored
            ' only when that child is this form.
            If Not (objTabPageMDIChildArr.Name = Me.Name) Then
                Exit Sub
            End If

            ' Any stored row with report type "0" means a filter was saved; a quick filter is
            ' checked first and takes precedence over an advanced one.
            If Not (DBase.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " + DBase.Quotes(objTabPageMDIChildArr.ReportID) _
                   + " AND [Report Type] = " + DBase.Quotes("0"), "IISGlobalDatabase.mdb") = 0) Then
                DBase.IsQuickFilterApplied(objTabPageMDIChildArr.ReportID, StandardReportType, IsQuickFilterApplied, QuickFilterCondition)
                If (IsQuickFilterApplied) Then
                    ' The quick-filter controls are filled only when the stored condition splits
                    ' into field, operator and value.
                    If (DBase.SeperatedFilterCondtions(QuickFilterCondition, field, [Operator], FilterValue)) Then
                        cmbSelectedField.Text = Trim(field)
                        cmbSelectedOperators.Text = Trim([Operator])
                        Me.txtEnteredValue.Text = FilterValue
                        mnuFilterStatus.Text = "Filter: " + field + " " _
                         + [Operator] + " '" + FilterValue + "' (Quick Filter)"
                        Me.cboAdvancedFilters.Text = NoFilter
                    End If
                Else
                    DBase.IsAdvancedFilterApplied(objTabPageMDIChildArr.ReportID, StandardReportType, IsAdvancedFilterApplied, AdvancedFilterName)
                    ' For an advanced filter the combo shows its name and the quick-filter
                    ' controls go back to their prompts.
                    If (IsAdvancedFilterApplied) Then
                        Me.cboAdvancedFilters.Text = AdvancedFilterName
                        If Me.cboAdvancedFilters.Text = NoFilter Then
                            Me.cboAdvancedFilters.Text = AdvancedFilterName
                        End If
                        Me.mnuFilterStatus.Text = "Filter: " & AdvancedFilterName & " (Advanced Filter)"
                        Me.cmbSelectedField.Text = SELECT_ITEM
                        Me.cmbSelectedOperators.Text = SELECT_OPERATOR
                        Me.txtEnteredValue.Text = String.Empty
                    End If
                End If
            Else
                Me.mnuFilterStatus.Text = "Filter: Not Applied"

            End If

            ' A _bottomTabTag of -1 means no tab is pending. Otherwise the recycle tab control is
            ' shown and selects that index once, then the tag is reset so later Shown events do
            ' not select it again.
            If Me._bottomTabTag <> -1 Then
                AppPoolRecycleTab.Visible = True
                AppPoolRecycleTab.SelectTab(Me._bottomTabTag)
                Me._bottomTabTag = -1
            End If

            DBase = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Application pool", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub RefreshIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshIcon.Click
        Try
            ' Reloads the pool data and then marks no filter as applied.
            applicationPoolRefresh()
            isAppliedFilter = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub ExportIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportIcon.Click
        Try
            ' Export passes False to ExportReport, while the printer button passes True to the
            ' same method.
            MainForm.ExportReport(False)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub Printer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Printer.Click
        Try
            MainForm.ExportReport(True)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ApplicationPools", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works only while the advanced combo shows the no-filter text. It reloads the unfiltered
    ''' query, resets the field and value, and deletes the stored filter rows through UpdateFilter.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Dim DBase As Pelvera.ARKIIS.Common.DataBase
        Dim objTabPageMDIChildArr As Object
        Try
            DBase = New Pelvera.ARKIIS.Common.DataBase
            objTabPageMDIChildArr = MainForm.ActiveMdiChild
            If cboAdvancedFilters.Text <> "---No Filter---" Then
                Exit Sub
            End If
            DBase.ReadRecord(objTabPageMDIChildArr.CurrentQuery, AppPoolDataGrid, objTabPageMDIChildArr.CurrentDBName, False, False)
            objTabPageMDIChildArr.ResultQuery = CurrentQuery
            cmbSelectedField.Text = Me.cmbSelectedField.Items(0).ToString
            txtEnteredValue.Text = ""
            isAppliedFilter = False
            Me.mnuFilterStatus.Text = "Filter: Not Applied"
            UpdateFilter()
            Me.Show()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Application Pools", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub cmbSelectedOperators_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSelectedOperators.DropDown
        Dim OperatorText As String
        ' Reads the operator text and writes it back unchanged when the list opens.
        OperatorText = cmbSelectedOperators.Text
        cmbSelectedOperators.Text = OperatorText
    End Sub

    Private Sub AppPooltoolbar_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles AppPooltoolbar.ItemClicked
    End Sub

#End Region

    ''' <summary>
    ''' Tries to reach IIS on the named machine: it opens a remote ServerManager and reads its
    ''' Sites, and returns True only if that succeeds. An empty name returns the function's default
    ''' of False. The ServerManager is disposed in Finally on every path.
    ''' </summary>
    Private Function IsValidServer(ByVal serverName As String) As Boolean
        Dim objServerManager As ServerManager = Nothing
        Dim IsValid As Boolean
        IsValid = False
        Cursor.Current = Cursors.WaitCursor
        Try
            serverName = UCase(Trim(serverName))
            Dim objSiteCollection As SiteCollection
            ' Len returns an Integer, which is converted to Boolean, so any non-zero length counts
            ' as True. For example, " web1 " becomes "WEB1" with length 4, so the server is
            ' contacted.
            If Len(serverName) Then
                objServerManager = ServerManager.OpenRemote(serverName)
                objSiteCollection = objServerManager.Sites
                IsValidServer = True
            End If
        Catch ex As Exception
            If TypeOf ex Is System.Runtime.InteropServices.COMException Then
                Dim tmpException As System.Runtime.InteropServices.COMException
                tmpException = ex
                If tmpException.ErrorCode <> &H800706BA Then

                End If
            ElseIf TypeOf ex Is UnauthorizedAccessException Then


            Else

            End If
            ' Whatever the exception type, it is logged and the function returns False.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Application Pool", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Cursor.Current = Cursors.Default
            IsValidServer = False
        Finally
            If objServerManager IsNot Nothing Then objServerManager.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Deletes every stored quick or advanced filter row in IISGlobalDatabase.mdb for the active
    ''' child's report with report type "0". Returns True on success, or False after logging a
    ''' failure.
    ''' </summary>
    Private Function UpdateFilter() As Boolean
        Dim ObjCommon As Pelvera.ARKIIS.Common.DataBase
        Dim objTabPageMDIChildArr As Object
        Dim SQLstr As String
        ObjCommon = New Pelvera.ARKIIS.Common.DataBase
        Try
            objTabPageMDIChildArr = MainForm.ActiveMdiChild
            SQLstr = "Delete * from tblQuickAndAdvancedFilter where [Report ID]= " & ObjCommon.Quotes(objTabPageMDIChildArr.ReportID) & " and [Report Type] = " & ObjCommon.Quotes("0")
            ObjCommon.DeleteRecord(SQLstr, "IISGlobalDatabase.mdb", "")
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Web Sites", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the filtered query from the stored filter for a report and type; finalQuery keeps
    ''' its value when nothing is stored or no filter is applied. The return value only tells
    ''' whether an exception occurred, not whether a filter was found.
    ''' </summary>
    Public Function GetFilterConditionforQuickFilterORAdvancedfilter(ByVal reportID As String, ByVal reportType As String, ByVal currentQuery As String, ByRef finalQuery As String) As Boolean
        Dim ErrorTrap As Boolean
        Dim ObjCommon As Pelvera.ARKIIS.Common.DataBase
        Dim IsQuickFilterApplied As Boolean
        Dim QuickFilterCondition As String = String.Empty
        Dim AdvancedFilterName As String = String.Empty
        Dim IsAdvancedFilterApplied As Boolean = False
        Dim SystemColumn As String = String.Empty
        Dim Operators As String = String.Empty
        Dim SpliterChar As String = String.Empty
        Dim FinalQuery_Part1 As String = String.Empty
        Dim Filtercondition As String = String.Empty
        Dim FiltercolName As String = String.Empty
        Dim length As Integer
        Dim close As Integer
        ObjCommon = New Pelvera.ARKIIS.Common.DataBase

        Try
            If (ObjCommon.NumberOfRecords("Select Count(*) from tblQuickAndAdvancedFilter where [Report ID] = " + ObjCommon.Quotes(reportID) _
                              + " AND [Report Type] = " + ObjCommon.Quotes(reportType), "IISGlobalDatabase.mdb") <> 0) Then
                ObjCommon.IsQuickFilterApplied(reportID, reportType, IsQuickFilterApplied, QuickFilterCondition)
                If (IsQuickFilterApplied) Then

                    If (QuickFilterCondition <> String.Empty) Then

                        ' Splits off any text before the first "[" so it can be put back later.
                        ' For "NOT [Name] = 'a'", InStr gives 5, SpliterChar becomes "NOT " and
                        ' "[Name] = 'a'" remains. With no "[" at all InStr gives 0, Substring
                        ' throws, and the function returns False.
                        Filtercondition = Trim(QuickFilterCondition)
                        length = InStr(Filtercondition, "[")
                        close = InStr(Filtercondition, "]")
                        If length <> 1 Then
                            SpliterChar = Filtercondition.Substring(0, length - 1)
                            Filtercondition = Filtercondition.Remove(0, SpliterChar.Length)
                        End If

                    End If

                    ' ParseFilterQuery turns the bracketed condition into the operator text used
                    ' in the query.
                    Operators = ObjCommon.ParseFilterQuery(Trim(Filtercondition))

                    ' For built-in reports, the first bracketed column is swapped for the name
                    ' ChangeFilterFieldName returns for the report's tab, at every place it
                    ' occurs. For "[Pool Name] = 'a'", firstIndex is 1 and lastIndex is 11, so Mid
                    ' takes "[Pool Name]".
                    If (reportType = BuiltinReportType) Then
                        Dim tabName As String
                        tabName = ObjCommon.GetSelectedTabName(reportID)
                        Operators = Trim(Operators)
                        Dim firstIndex As Integer
                        firstIndex = InStr(Operators, "[")
                        Dim lastIndex As Integer
                        lastIndex = InStr(Operators, "]")
                        lastIndex = lastIndex - (firstIndex - 1)
                        SystemColumn = Mid(Operators, firstIndex, lastIndex)
                        FiltercolName = SystemColumn
                        SystemColumn = ObjCommon.ChangeFilterFieldName(tabName, SystemColumn, "")
                        Operators = Replace(Operators, FiltercolName, SystemColumn)
                        FinalQuery_Part1 = FinalQuery_Part1 & Operators & " "
                    Else
                        FinalQuery_Part1 = FinalQuery_Part1 & Operators
                    End If

                    ' A length of 1 means the condition began with "["; any other value puts the
                    ' split-off prefix back in front.
                    If length <> 1 Then
                        FinalQuery_Part1 = SpliterChar & FinalQuery_Part1
                    End If

                    finalQuery = currentQuery & " AND (" & FinalQuery_Part1 + ")"

                Else
                    ObjCommon.IsAdvancedFilterApplied(reportID, reportType, IsAdvancedFilterApplied, AdvancedFilterName)
                    If (IsAdvancedFilterApplied) Then
                        ' For an advanced filter, the whole query is built by
                        ' DisplayAdvancedFilterCondition from the stored filter name.
                        finalQuery = DisplayAdvancedFilterCondition(reportID, reportType, AdvancedFilterName, currentQuery)
                    End If
                End If
            End If
            ErrorTrap = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ErrorTrap = False
        Finally
            ObjCommon = Nothing
        End Try
        Return ErrorTrap
    End Function

    ''' <summary>
    ''' Splits a stored condition and strips the brackets from the field name. If that bare name
    ''' passes IsNumeric the numeric builder is used, otherwise the text builder: "[3]" takes the
    ''' numeric path and "[Name]" the text path. Returns empty text when the split fails or an
    ''' exception is logged.
    ''' </summary>
    Private Function DisplayQuickFilterCondition(ByVal filtercondition As String) As String
        Dim FilteredCondition As String
        Dim ObjDatabase As Pelvera.ARKIIS.Common.DataBase
        ObjDatabase = New Pelvera.ARKIIS.Common.DataBase
        FilteredCondition = String.Empty
        Dim CheckForInteger, ResultString As String
        ResultString = String.Empty
        Dim [Operator] As String = String.Empty
        Dim field As String = String.Empty
        Dim Value As String = String.Empty
        Try

            If ObjDatabase.SeperatedFilterCondtions(filtercondition, field, [Operator], Value) Then
                CheckForInteger = Replace(field, "[", "")
                CheckForInteger = Replace(CheckForInteger, "]", "")
                If ObjDatabase.IsNumeric(CheckForInteger) Then
                    ResultString = ObjDatabase.PrepareFilterConditionforNumeric(Trim(field), Trim([Operator]), Value)
                Else
                    ResultString = ObjDatabase.PrepareFilterCondition(Trim(field), Trim([Operator]), Value)
                End If

            End If

            Return ResultString
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return String.Empty
        Finally
            ObjDatabase = Nothing
        End Try
    End Function

End Class
