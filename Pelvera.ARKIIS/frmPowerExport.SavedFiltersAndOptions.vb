' Backs part of the export form: it loads, edits and deletes saved advanced filters, and handles
' the folder, printer, run-as account and schedule controls. Filter methods build SQL against
' three saved-filter tables (filters, conditions, column lists) keyed by filter name, report ID
' and report type, and all run through a DataBase helper on the "SavedFilters.src" source. Report
' types pass through ReportTypeLiteral before being put into SQL. Event handlers keep dependent
' controls enabled or disabled, and clamp numeric inputs. Errors are written to the shared error
' log and not rethrown, so failing Boolean functions return False.
Imports Pelvera.ARKIIS.Common
Imports Microsoft.Win32
Imports System.IO
Imports Pelvera.Office.Application.Logging

Partial Public Class frmPowerExport
    Inherits System.Windows.Forms.Form

#Region " Variables "

#End Region

#Region " Controls "

#End Region


#Region "Save Advance Filter Section"

    ''' <summary>
    ''' Fills the advanced-filter form for one saved filter: the filter name, then its conditions,
    ''' then its columns. Control reaches Return True only on the success path; any exception ends
    ''' in the Catch, which returns nothing, so the caller gets False.
    ''' </summary>
    Function EditAdvancedFilter(ByRef selectedFilterName As String, ByVal selectedReportID As String, ByVal selectedReportType As String) As Boolean
        Dim oPageController As Object
        Dim strSQL As String
        Dim insertIndex As Integer
        Dim FieldArray() As String
        Dim buffer As String
        Dim totlelen As Integer
        Dim eleName As String
        Dim fieldItem As String
        Dim storedFieldName
        Dim index As Integer
        Dim dbFilter As DataBase


        Try
            buffer = String.Empty
            FieldArray = Nothing
            storedFieldName = Nothing
            eleName = String.Empty
            dbFilter = New DataBase
            ' Parsing happens before any SQL is built, so a non-numeric report type throws here
            ' and skips every query.
            selectedReportType = ReportTypeLiteral(selectedReportType)

            Cursor.Current = Cursors.WaitCursor
            oPageController = MainForm.ActiveMdiChild

            ' The filter name is passed ByRef to the reader, and the next queries use whatever
            ' value selectedFilterName holds after this call.
            strSQL = "Select [Filter Name] from tblSavedFilters where [Report ID] = " & dbFilter.Quotes(selectedReportID) & " AND [Report Type] = " & selectedReportType
            dbFilter.ReadRecordAdvancedFilterforPowerExport(strSQL, "SavedFilters.src", selectedFilterName)

            strSQL = "Select count([Filter Name]) from tblSavedFilters where [Filter Name] = " & dbFilter.Quotes(selectedFilterName) & " AND [Report ID] = " & dbFilter.Quotes(selectedReportID) & " AND [Report Type] = " & selectedReportType
            ' The count result is used as a condition, so a zero count skips all loading and the
            ' method still returns True.
            If dbFilter.NumberOfRecords(strSQL, "SavedFilters.src") Then

                strSQL = "Select [Condition] from tblSavedFilterConditions where [Filter Name] = " & dbFilter.Quotes(selectedFilterName) & " AND [Report ID] = " & dbFilter.Quotes(selectedReportID) & " AND [Report Type] = " & selectedReportType
                dbFilter.LoadFilterConditions(strSQL, frmAdvancedFilter.lstConditions, "SavedFilters.src")

                strSQL = "Select count([Field]) from tblSavedFilterColumnsList where [Filter Name] = " & dbFilter.Quotes(selectedFilterName) & " AND [Report ID] = " & dbFilter.Quotes(selectedReportID) & " AND [Report Type] = " & selectedReportType
                ' Columns load only when at least one saved column row exists; otherwise the combo
                ' box and StoredFieldNameForEdit are left as they were.
                If dbFilter.NumberOfRecords(strSQL, "SavedFilters.src") Then

                    strSQL = "Select [Field] from tblSavedFilterColumnsList where [Filter Name] = " & dbFilter.Quotes(selectedFilterName) & " AND [Report ID] = " & dbFilter.Quotes(selectedReportID) & " AND [Report Type] = " & selectedReportType
                    buffer = dbFilter.GetFieldNameAndTableNameforAdvancedFiltersorAnyExpression(strSQL, "SavedFilters.src")

                    FieldArray = Split(buffer, ",")
                    ReDim FieldArray(UBound(FieldArray))

                    ReDim storedFieldName(UBound(FieldArray))
                    FieldArray = Split(buffer, ",")
                    For index = 0 To UBound(FieldArray)

                        fieldItem = Trim(FieldArray(index))
                        ' Cuts the bracketed name out of each item, brackets included. For
                        ' "tbl.[Amount]", "[" is at 5 and "]" at 12, so the length is 12-(5-1)=8
                        ' and Mid gives "[Amount]". An item with no "[" gives start 0, which Mid
                        ' rejects, and the Catch then returns False.
                        insertIndex = InStr(fieldItem, "[")
                        totlelen = InStr(fieldItem, "]")

                        totlelen = totlelen - (insertIndex - 1)
                        eleName = Mid(fieldItem, insertIndex, totlelen)

                        storedFieldName(index) = eleName.ToString
                    Next

                    ' The bracket-only names are kept on the form for the edit, while the full
                    ' untrimmed items go to the combo box.
                    Me.StoredFieldNameForEdit = storedFieldName
                    dbFilter.LoadFieldstoComboBoxforAdvancedFilter(FieldArray, frmAdvancedFilter.cboSelectedFields)

                End If
            End If

            oPageController = Nothing

            Cursor.Current = Cursors.Default
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        End Try
    End Function


    ''' <summary>
    ''' Removes a saved filter after a Yes/No prompt. It returns True once the deletes have run and
    ''' False when the user answers No. When no matching filter exists, or something fails, the
    ''' function ends with no return value, which gives False.
    ''' </summary>
    Function DeleteAdvancedFilterName(ByVal filterName As String, ByVal reportID As String, ByVal reportType As String) As Boolean

        Dim strSQL As String
        Dim dbFilter As New DataBase

        Try
            Cursor.Current = Cursors.WaitCursor

            reportType = ReportTypeLiteral(reportType)

            ''code for deleting already saved Filters which have same name of the user entered Filter name
            strSQL = "Select count([Filter Name]) from tblSavedFilters where [Filter Name] = " & dbFilter.Quotes(filterName) & " AND [Report Type] = " & reportType & " AND [Report ID] = " & dbFilter.Quotes(reportID)
            ' Checks that the filter exists before asking, so the user is never prompted for a
            ' name that has no rows.
            If dbFilter.NumberOfRecords(strSQL, "SavedFilters.src") Then
                If MessageBox.Show("Are you sure want to delete the  " & dbFilter.Quotes(filterName), "Delete Filter", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' Deletes from the three tables with the same name, report type and report ID
                    ' keys. This removes the filter row, its conditions and its column list
                    ' together.
                    strSQL = "Delete * from tblSavedFilters where [Filter Name] = " & dbFilter.Quotes(filterName) & " AND [Report Type] = " & reportType & " AND [Report ID] = " & dbFilter.Quotes(reportID)
                    dbFilter.DeleteRecord(strSQL, "SavedFilters.src", "")

                    strSQL = "Delete * from tblSavedFilterConditions where [Filter Name] = " & dbFilter.Quotes(filterName) & " AND [Report Type] = " & reportType & " AND [Report ID] = " & dbFilter.Quotes(reportID)
                    dbFilter.DeleteRecord(strSQL, "SavedFilters.src", "")

                    strSQL = "Delete * from tblSavedFilterColumnsList where [Filter Name] = " & dbFilter.Quotes(filterName) & " AND [Report Type] = " & reportType & " AND [Report ID] = " & dbFilter.Quotes(reportID)
                    dbFilter.DeleteRecord(strSQL, "SavedFilters.src", "")
                    Return True
                Else
                    Return False
                End If
            End If

            ' This reset runs only when no matching filter was found; the Return paths above leave
            ' it out.
            Cursor.Current = Cursors.Default

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmPowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        Finally
            dbFilter = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Makes the report type safe to put into SQL without quotes by parsing it as a Long and
    ''' printing it back in invariant culture. For example, " +7 " becomes "7" and "-3" stays "-3".
    ''' Text such as "7a" throws a FormatException, and values past the Long range throw an
    ''' OverflowException; both reach the caller's Catch.
    ''' </summary>
    Private Shared Function ReportTypeLiteral(ByVal reportType As String) As String
        Return Long.Parse(reportType, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Any mouse movement over the form puts back the default cursor, so a wait cursor does not
    ''' stay after a method exits early.
    ''' </summary>
    Private Sub frmPowerExport_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Cursor.Current = Cursors.Default
    End Sub

#End Region

#Region "Folder Browser Code"

    Private Sub cmdBrowseFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseFolder.Click
        Try
            ' IsSpaceClick makes the handler skip exactly one click and clears the flag, so the
            ' next click opens the dialog as usual.
            If IsSpaceClick Then
                IsSpaceClick = False
                Exit Sub
            End If

            Dim cancel As Boolean = False
            Refresh()
            Me.BrowseForFolder.Description = "Select a directory for export"
            ' Opens the dialog at the current path when one is typed in. If the user cancels,
            ' SelectedPath keeps that same value and the text box is rewritten unchanged.
            If txtExportPath.Text <> String.Empty Then
                Me.BrowseForFolder.SelectedPath = txtExportPath.Text
            End If
            Me.BrowseForFolder.ShowDialog()
            If Me.BrowseForFolder.SelectedPath <> String.Empty Then
                txtExportPath.Text = Me.BrowseForFolder.SelectedPath
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
#End Region

#Region "Enumarate Printer"

    ''' <summary>
    ''' Refills the printer list from the installed printers in the order the system reports them.
    ''' </summary>
    Private Sub EnumeratePrinters()
        Dim idx As Integer
        Dim strPrinterName As String

        Try
            Cursor.Current = Cursors.WaitCursor
            cmbPrint.Items.Clear()
            For idx = 0 To System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count - 1
                strPrinterName = System.Drawing.Printing.PrinterSettings.InstalledPrinters.Item(idx)
                cmbPrint.Items.Add(strPrinterName)
                ' Runs on each pass, so the first printer ends up selected. With no printers the
                ' loop never runs and the combo stays empty.
                cmbPrint.Text = cmbPrint.Items(0)
            Next
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Indeterminate matches neither branch, so the printer controls keep their current enabled
    ''' state.
    ''' </summary>
    Private Sub chkPrint_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPrint.CheckStateChanged
        Try
            If chkPrint.CheckState = CheckState.Checked Then
                cmbPrint.Enabled = True
                lblPrint.Enabled = True
            ElseIf chkPrint.CheckState = CheckState.Unchecked Then
                cmbPrint.Enabled = False
                lblPrint.Enabled = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables every export control as a group, keyed on the checkbox state; an
    ''' indeterminate state changes nothing.
    ''' </summary>
    Private Sub chkExport_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkExport.CheckStateChanged
        Try
            If chkExport.CheckState = CheckState.Checked Then
                lblExportPath.Enabled = True
                lblExportType.Enabled = True
                rdoHTML.Enabled = True
                rdoMDB.Enabled = True
                rdoPDF.Enabled = True
                rdoTIFF.Enabled = True
                rdoXLS.Enabled = True
                rdoCSV.Enabled = True
                chkExportSubFolder.Enabled = True
                txtExportPath.Enabled = True
                cmdBrowseFolder.Enabled = True
                ' HTML becomes the default export type each time export is turned on, and is
                ' cleared when export is turned off.
                rdoHTML.Checked = True
            ElseIf chkExport.CheckState = CheckState.Unchecked Then
                lblExportPath.Enabled = False
                lblExportType.Enabled = False
                rdoHTML.Enabled = False
                rdoMDB.Enabled = False
                rdoPDF.Enabled = False
                rdoTIFF.Enabled = False
                rdoXLS.Enabled = False
                rdoCSV.Enabled = False
                chkExportSubFolder.Enabled = False
                txtExportPath.Enabled = False
                cmdBrowseFolder.Enabled = False
                rdoHTML.Checked = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)

        End Try
    End Sub

#End Region


#Region "Running Account"

    Private Sub GetUserName()
        txtRunAs.Text = My.User.Name
        Username = txtRunAs.Text
        SetUserName = Username
    End Sub

    ''' <summary>
    ''' Reads and writes the shared Username field directly, with no checks.
    ''' </summary>
    Property SetUserName() As String
        Get
            Return Username
        End Get
        Set(ByVal Value As String)
            Username = Value
        End Set
    End Property

#End Region

#Region "Date and time section"
    Sub SetvaluesforStep5()
        ' Selects the first schedule entry, so the combo must hold at least one item before this
        ' runs.
        cmbSchedule.Text = cmbSchedule.Items(0)
    End Sub


    ''' <summary>
    ''' Wired to KeyPress despite its name. It accepts only digits and backspace (code 8), and
    ''' blocks a third digit: with "12" already typed, pressing "3" is rejected.
    ''' </summary>
    Private Sub numMonths_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles numMonths.KeyPress
        Try
            If (Not Char.IsNumber(e.KeyChar)) And (Asc(e.KeyChar) <> 8) Then
                e.Handled = True
            ElseIf (Len(numMonths.Text) = 2) And (Char.IsNumber(e.KeyChar)) Then
                e.Handled = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub numMonths_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numMonths.ValueChanged
        Dim monthyear As Boolean = False
        Dim vCount As Boolean = False

        Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clamps the weekly interval to 1..10000 after each key: 0 becomes 1 and 12000 becomes 10000.
    ''' Empty text is set to 1 only when the value checks do not match first.
    ''' </summary>
    Private Sub numWeekly_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles numWeekly.KeyUp
        Try
            If (numWeekly.Value = 0) Then
                numWeekly.Value = 1
            ElseIf (numWeekly.Value > 10000) Then
                numWeekly.Value = 10000
            ElseIf (numWeekly.Text = String.Empty) Then
                numWeekly.Text = 1
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same 1..10000 clamp when the value changes. Setting Value raises this event
    ''' again, but the new value is in range, so it stops after one more pass.
    ''' </summary>
    Private Sub numWeekly_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numWeekly.ValueChanged
        Try
            If (numWeekly.Value = 0) Then
                numWeekly.Value = 1
            ElseIf (numWeekly.Value > 10000) Then
                numWeekly.Value = 10000
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same key-up clamp as the weekly box, applied to the daily interval.
    ''' </summary>
    Private Sub numDaily_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles numDaily.KeyUp
        Try
            If (numDaily.Value = 0) Then
                numDaily.Value = 1
            ElseIf (numDaily.Value > 10000) Then
                numDaily.Value = 10000
            ElseIf (numDaily.Text = String.Empty) Then
                numDaily.Text = 1
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same value clamp as the weekly box: the daily interval is kept between 1 and 10000.
    ''' </summary>
    Private Sub numDaily_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numDaily.ValueChanged
        Try
            If (numDaily.Value = 0) Then
                numDaily.Value = 1
            ElseIf (numDaily.Value > 10000) Then
                numDaily.Value = 10000
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the lower bound is enforced here: a value of 0 is pushed up to 1.
    ''' </summary>
    Private Sub NumericUpDown2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown2.ValueChanged
        Try
            If (NumericUpDown2.Value = 0) Then
                NumericUpDown2.Value = 1
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The months count and its label follow this radio button's checked state.
    ''' </summary>
    Private Sub rdoDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoDay.CheckedChanged
        Try
            If rdoDay.Checked = True Then
                numMonths.Enabled = True
                lblMonths1.Enabled = True
                cmdSelectMonths.Enabled = True
            ElseIf rdoDay.Checked = False Then
                numMonths.Enabled = False
                lblMonths1.Enabled = False
                cmdSelectMonths.Enabled = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The week-day and week combos and their label are usable only while this option is checked.
    ''' This keeps them in step with the day-based option.
    ''' </summary>
    Private Sub rdoMonths_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoMonths.CheckedChanged
        Try
            If rdoMonths.Checked = True Then
                cmbWeekDay.Enabled = True
                cmbWeeks.Enabled = True
                lblMonths2.Enabled = True
            ElseIf rdoMonths.Checked = False Then
                cmbWeekDay.Enabled = False
                cmbWeeks.Enabled = False
                lblMonths2.Enabled = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub


#End Region

#Region "Export and Print Option"
    ''' <summary>
    ''' Returns False only when export and print are both Unchecked, so an Indeterminate box counts
    ''' as chosen. An exception also returns False through the empty Catch path.
    ''' </summary>
    Private Function CheckExportorPrintOptions() As Boolean
        Try
            If chkExport.CheckState = CheckState.Unchecked And chkPrint.CheckState = CheckState.Unchecked Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmpowerExport", System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function

#End Region


End Class
