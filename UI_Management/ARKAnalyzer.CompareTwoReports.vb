' Builds a side-by-side table of modified records from a comparison result, and runs a batch
' comparison over every stored report. CollectModifiedRecordsExtraColumn collects the property
' columns of the modified-records table. For each one it calls
' GetCorrespondingColumnvaluesExtraColumn. That method asks GetCorrespondingRowvaluesExtraColumn
' to sort the column's values into a reference list and a compared list, then writes one output
' row per index. The column headers and the reference folder always come from the
' objreportSelectionInfo field. CompareReports gives each stored report a fresh
' ReportSelectionInfo, runs the comparison, keeps results in storedComparedResult, exports when
' export mode is chosen, and reports progress and cancellation through statusUpdaterObject.
Option Explicit On
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Imports System.Runtime.InteropServices
Imports System.Data
Imports Microsoft.VisualBasic.FileIO
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application
Imports ARK_Data_Management
Imports Pelvera.ReportAnalyzer
Imports Pelvera.ReportViewer.Manager
Imports Pelvera.Office.Application.FileHandlers
Imports ARK_Analyzer_Library

Imports Pelvera.Office.Application.Security

Partial Public Class ARKAnalyzer

    Implements ARK_Data_Management.TrackFilterClass
    Implements ARK_Data_Management.IProcessingDialog
    Implements ARK_Data_Management.DirectComparison

    '19/03/2008: Added variable to store the complete compared info

#Region "'Compare Two Reports"

#Region "Compare Reports with extra column - Delete Interaction in Save History"

    ''' <summary>
    ''' Turns one property column into rows of tblmodifiedrecords, pairing the nth reference-side
    ''' value with the nth compared-side value. tblmodifiedrecords must already have "Properties"
    ''' and the "Reference &lt;resource&gt;" and "Compared &lt;resource&gt;" columns, whose names
    ''' come from the objreportSelectionInfo field.
    ''' </summary>
    Private Sub GetCorrespondingColumnvalues(ByVal colname As String, ByVal resultinfo As Object, _
                                                    ByVal tblmodifiedrecords As DataTable)
        Dim strrefstream(), strcomparedstream() As String

        Dim strref As String = Nothing
        Dim strCompared As String = Nothing

        Dim intmodifiedrows As Integer = 0
        Dim modifiedDatarow As DataRow = Nothing
        Try
            GetCorrespondingRowvalues(colname, strrefstream, strcomparedstream, resultinfo)
            ' The bound is the longer length minus 2 because each joined string ends with
            ' SPLIT_CHARACTER, so Split leaves a trailing empty element. Example: reference values
            ' A and B with compared value C give [A,B,""] and [C,""]. Max is 3, so indices 0 and 1
            ' run and produce A/C and B/blank. If the arrays were never assigned, Length throws
            ' and the Catch logs it, so no rows are added.
            For intmodifiedrows = 0 To System.Math.Max(strrefstream.Length, strcomparedstream.Length) - 2
                modifiedDatarow = Nothing
                modifiedDatarow = tblmodifiedrecords.NewRow
                modifiedDatarow("Properties") = colname

                ' The index check stops the shorter side from running out of range. An empty
                ' string is not written, so the cell stays DBNull.
                If intmodifiedrows < strrefstream.Length AndAlso strrefstream(intmodifiedrows) <> "" Then _
                    modifiedDatarow("Reference" + Space(1) + objreportSelectionInfo.CompareResource) = strrefstream(intmodifiedrows)
                If intmodifiedrows < strcomparedstream.Length AndAlso strcomparedstream(intmodifiedrows) <> "" Then _
                    modifiedDatarow("Compared" + Space(1) + objreportSelectionInfo.CompareResource) = strcomparedstream(intmodifiedrows)
                tblmodifiedrecords.Rows.Add(modifiedDatarow)
            Next
        Catch excp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses late binding on resultinfo, which must expose ComparedDataset with a table at
    ''' _MODIFIED_TYPE that has a _FILE_PATH_COLUMN_ALIAS column. The ByRef arrays are assigned only
    ''' when that table has rows.
    ''' </summary>
    Private Sub GetCorrespondingRowvalues(ByVal name As String, ByRef streamsRefrence() As String, ByRef stremasCompared() As String, ByVal resultinfo As Object)
        Dim strRef As String = String.Empty
        Dim strCompare As String = String.Empty
        Try

            If Not resultinfo Is Nothing Then
                If resultinfo.ComparedDataset.Tables.Count > 0 Then
                    If resultinfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows.Count > 0 Then
                        Dim objrow As DataRow
                        For Each objrow In resultinfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows
                            ' A row counts as reference-side only when its path column equals the
                            ' folder of the reference file held in the objreportSelectionInfo
                            ' field, not in resultinfo. Rows from every other folder are pooled on
                            ' the compared side in row order.
                            If objrow(_FILE_PATH_COLUMN_ALIAS) = System.IO.Path.GetDirectoryName(objreportSelectionInfo.AbsoluteReferenceFile) Then
                                strRef = strRef & objrow(name) & SPLIT_CHARACTER
                            Else
                                strCompare = strCompare & objrow(name) & SPLIT_CHARACTER
                            End If
                        Next
                        ' Split on an empty string returns one empty element, so a side with no
                        ' rows still gives an array of length 1.
                        streamsRefrence = Split(strRef, SPLIT_CHARACTER)
                        stremasCompared = Split(strCompare, SPLIT_CHARACTER)
                    End If
                End If
            End If

        Catch excp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds resultable as the modified-records grid with four columns: property name, the "(s)"
    ''' column, reference value and compared value. When resultInfo is omitted, the
    ''' objreportSelectionInfo field is used. The cursor shows busy until Finally restores it.
    ''' </summary>
    Private Sub CollectModifiedRecordsExtraColumn(Optional ByVal resultInfo As Object = Nothing, Optional ByRef resultable As DataTable = Nothing)
        Cursor.Current = Cursors.WaitCursor
        Dim dt As New DataTable
        Dim colnames As New List(Of String)
        Try
            Dim objcolumn As DataColumn
            Dim objcolname As String
            If resultInfo Is Nothing Then resultInfo = objreportSelectionInfo

            ' Each header is added only if it is absent, so a CompareResource that makes two
            ' header names equal does not make Columns.Add throw.
            If Not dt.Columns.Contains("Properties") Then dt.Columns.Add("Properties")
            If Not dt.Columns.Contains(objreportSelectionInfo.CompareResource + "(s)") Then dt.Columns.Add(objreportSelectionInfo.CompareResource + "(s)")
            If Not dt.Columns.Contains("Reference" + Space(1) + objreportSelectionInfo.CompareResource) Then dt.Columns.Add("Reference" + Space(1) + objreportSelectionInfo.CompareResource)
            If Not dt.Columns.Contains("Compared" + Space(1) + objreportSelectionInfo.CompareResource) Then dt.Columns.Add("Compared" + Space(1) + objreportSelectionInfo.CompareResource)


            ' These early exits leave resultable untouched, so the caller keeps its previous rows
            ' when there is nothing modified to show.
            If resultInfo Is Nothing OrElse Not resultInfo.ComparedDataset.Tables.Count > 0 Then Exit Sub
            If Not resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows.Count > 0 Then Exit Sub
            If Not resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Columns.Count > 0 Then Exit Sub
            For Each objcolumn In resultInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Columns
                ' Every column except the path, folder-name and "Web Site Name" columns becomes a
                ' property, and colnames skips repeats. Each property then adds its own block of
                ' rows, so the result is grouped by property in the table's column order.
                If Not colnames.Contains(objcolumn.ToString) And objcolumn.ToString <> _FILE_PATH_COLUMN_ALIAS And objcolumn.ToString <> _FOLDER_NAME_COLUMN_ALIAS And objcolumn.ToString <> "Web Site Name" Then colnames.Add(objcolumn.ToString)

            Next

            For Each objcolname In colnames
                GetCorrespondingColumnvaluesExtraColumn(objcolname, resultInfo, dt)
            Next
            ' Clear followed by Merge replaces the caller's rows, and Merge also adds any of dt's
            ' columns the caller's table lacks. resultable has to be passed in: with its default
            ' of Nothing, Clear throws and the Catch logs it.
            resultable.Clear()
            resultable.Merge(dt)
        Catch excp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, excp.Message)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Works like GetCorrespondingRowvalues but also collects each row's third column (by position,
    ''' index 2) into RefColumn and CompColumn. These lists are filled in step with the value lists,
    ''' so the same index points at the same source row.
    ''' </summary>
    Private Sub GetCorrespondingRowvaluesExtraColumn(ByVal name As String, ByRef streamsRefrence() As String, ByRef stremasCompared() As String, ByRef RefColumn() As String, ByRef CompColumn() As String, ByVal resultinfo As Object)
        Dim strRef As String = String.Empty
        Dim strCompare As String = String.Empty
        Dim strRefColumn As String = String.Empty
        Dim strCompColumn As String = String.Empty
        Try

            If Not resultinfo Is Nothing Then
                If resultinfo.ComparedDataset.Tables.Count > 0 Then
                    If resultinfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows.Count > 0 Then
                        Dim objrow As DataRow
                        For Each objrow In resultinfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows
                            If objrow(_FILE_PATH_COLUMN_ALIAS) = System.IO.Path.GetDirectoryName(objreportSelectionInfo.AbsoluteReferenceFile) Then
                                strRef = strRef & objrow(name) & SPLIT_CHARACTER
                                ' ToString turns a DBNull in that third column into an empty
                                ' string, which the caller then treats as "no value".
                                strRefColumn = strRefColumn & objrow(2).ToString & SPLIT_CHARACTER

                            Else

                                strCompare = strCompare & objrow(name) & SPLIT_CHARACTER
                                strCompColumn = strCompColumn & objrow(2).ToString & SPLIT_CHARACTER

                            End If
                        Next
                        streamsRefrence = Split(strRef, SPLIT_CHARACTER)
                        stremasCompared = Split(strCompare, SPLIT_CHARACTER)
                        RefColumn = Split(strRefColumn, SPLIT_CHARACTER)
                        CompColumn = Split(strCompColumn, SPLIT_CHARACTER)
                    End If
                End If
            End If

        Catch excp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, excp.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same row building as GetCorrespondingColumnvalues, but it also fills the
    ''' "&lt;resource&gt;(s)" column from the positional third column that the row lookup collects.
    ''' </summary>
    Private Sub GetCorrespondingColumnvaluesExtraColumn(ByVal colname As String, ByVal resultinfo As Object, _
                                                        ByVal tblmodifiedrecords As DataTable)
        Dim strrefstream(), strcomparedstream(), stramscolumn(), strcompcolumn() As String

        Dim strref As String = Nothing

        Dim strCompared As String = Nothing

        Dim intmodifiedrows As Integer = 0
        Dim modifiedDatarow As DataRow = Nothing
        Try
            GetCorrespondingRowvaluesExtraColumn(colname, strrefstream, strcomparedstream, stramscolumn, strcompcolumn, resultinfo)
            ' Uses the same length-minus-2 bound as the plain version, so only the value lists set
            ' the row count. The third-column lists do not add rows.
            For intmodifiedrows = 0 To System.Math.Max(strrefstream.Length, strcomparedstream.Length) - 2
                modifiedDatarow = Nothing
                modifiedDatarow = tblmodifiedrecords.NewRow
                modifiedDatarow("Properties") = colname

                If intmodifiedrows < strrefstream.Length AndAlso strrefstream(intmodifiedrows) <> "" Then _
                    modifiedDatarow("Reference" + Space(1) + objreportSelectionInfo.CompareResource) = strrefstream(intmodifiedrows)
                If intmodifiedrows < strcomparedstream.Length AndAlso strcomparedstream(intmodifiedrows) <> "" Then _
                    modifiedDatarow("Compared" + Space(1) + objreportSelectionInfo.CompareResource) = strcomparedstream(intmodifiedrows)

                ' The "(s)" cell comes only from the reference side's value at this index. Rows
                ' past the last reference row leave it empty, even when a compared value exists.
                If intmodifiedrows < stramscolumn.Length AndAlso stramscolumn(intmodifiedrows) <> "" Then _
                    modifiedDatarow(objreportSelectionInfo.CompareResource + "(s)") = stramscolumn(intmodifiedrows)
                tblmodifiedrecords.Rows.Add(modifiedDatarow)
            Next
        Catch excp As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, excp.Message)
        End Try
    End Sub


#End Region

    Private Sub HistoryButton_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles HistoryButton.Click

        ' The saved product, as for the wizard: Show Output needs it before any comparison.
        LoadDatas()
        ShowComparisonHistory(Nothing)
    End Sub

#End Region

#Region "Compare Reports - Check Q funtionality in ARK.IE"

    ''' <summary>
    ''' The objreportSelectionInfo parameter hides the class field of the same name. Reassigning it
    ''' below changes only this local and never the field that the modified-records methods read.
    ''' </summary>
    Private Sub CompareReports(ByVal objreportStorageinfo As ARK_Data_Management.ReportStorageInfo, ByVal objreportSelectionInfo As ReportSelectionInfo)
        Dim stFolderNames As New List(Of String)

        Dim intselectedFoldercount As Long = 0
        Try
            Dim objreport As String
            Dim BoolHTMLReport As Boolean = True
            Dim intsourcefilteredcount As Long = 0
            Dim foldername As String
            ' The progress maximum is the number of stored reports. ProcessIndex starts at 0 and
            ' innerProcessIndex at 1 for this run.
            intselectedFoldercount = objreportStorageinfo.StoreReport.Count
            AddToolStatus.ProcessIndex = 0
            AddToolStatus.innerProcessIndex = 1
            intsourcefilteredcount = intselectedFoldercount
            AddToolStatus.processIndexMax = intselectedFoldercount
            Dim percentageCompleted As Long = 1
            Dim percentageCompleted_ExportAllFolders As Long = 1

            'Clear the stored compared result
            storedComparedResult.Clear()
            ' After the earlier Clear, storedComparedResult ends up holding only the reports
            ' compared in this run.
            For Each objreport In objreportStorageinfo.StoreReport
                If Me.statusUpdaterObject.IsCancelRequested = False Then
                    'To store the selected folders
                    For Each foldername In objreportSelectionInfo.GetTargetFolder
                        ' Target folders build up across passes. The first pass reads the caller's
                        ' selection, and later passes read the previous pass's new object, which
                        ' already received SetTargetFolder(stFolderNames). So the list only grows
                        ' and never holds a duplicate name.
                        If Not stFolderNames.Contains(foldername) Then
                            stFolderNames.Add(foldername)
                        End If
                    Next

                    ' Each report gets a new object, so every entry added to storedComparedResult
                    ' keeps its own reference file, target file and comparison data.
                    objreportSelectionInfo = New ReportSelectionInfo

                    objreportSelectionInfo.Productname = objreportStorageinfo.Productname
                    objreportSelectionInfo.AbsoluteReport = objreport
                    'Get Reference file
                    objreportSelectionInfo.AbsoluteReferenceFile = DeclareReferenceFile(objreport, objreportStorageinfo)
                    GetTargetFolderList(objreportSelectionInfo, objreportStorageinfo)
                    'Store the Target Folder
                    objreportSelectionInfo.SetTargetFolder(stFolderNames)


                    ' When exporting everything into one output, "Compare All" is passed as the
                    ' target file. Per-folder export and on-screen comparison get a concrete file
                    ' from DeclareTargetFile.
                    If objCompareModule.ExportRadioButton.Checked = True And objCompareModule.ExportEachFolderCheckBox.Checked = False Then
                        objreportSelectionInfo.AbsoluteTargetFile = "Compare All"
                    Else
                        objreportSelectionInfo.AbsoluteTargetFile = DeclareTargetFile(objreport, objreportSelectionInfo)
                    End If

                    objreportSelectionInfo.Iscanceled = False

                    GetComparisonDetails(objreportSelectionInfo.AbsoluteReferenceFile, objreportSelectionInfo.AbsoluteTargetFile, objreportSelectionInfo)
                    ' The cancel flag is checked again after GetComparisonDetails, so a cancel
                    ' raised during the comparison keeps that result out of storedComparedResult.
                    If Not Me.statusUpdaterObject.IsCancelRequested Then
                        storedComparedResult.Add(objreportSelectionInfo)
                    End If
                    If objCompareModule.ExportRadioButton.Checked = True Then
                        If objCompareModule.ExportEachFolderCheckBox.Checked = True Then
                            ExportAllFolders(objCompareModule.RecordTypeComboBox.SelectedItem.ToString, objreportSelectionInfo, objreport, objCompareModule.ExportPathTextBox.Text, objCompareModule.FormatComboBox.SelectedItem.ToString)
                        Else
                            ExportComparedReports(objCompareModule, objreportSelectionInfo)
                        End If
                    End If
                Else
                    ' CancelProcess is called, but the loop stops only once _IsProcessedCanceled
                    ' is set. Otherwise it moves on to the next report and returns here. Setting
                    ' BoolHTMLReport to False chooses the partial-export message.
                    statusUpdaterObject.CancelProcess()
                    If _IsProcessedCanceled Then
                        BoolHTMLReport = False
                        Exit For
                    End If
                End If

                ' Both branches send AddToolStatus.percentageCompleted. The local counters only
                ' make the first update in each mode switch the bar out of marquee style. Reports
                ' reached after a cancel still get an update.
                If objCompareModule.ExportRadioButton.Checked = True And objCompareModule.ExportEachFolderCheckBox.Checked = True Then
                    If percentageCompleted = 1 Then
                        Me.statusUpdaterObject.MarqueeStyle = False
                    End If
                    Me.statusUpdaterObject.OnProcessStatusUpdate(objreport, AddToolStatus.percentageCompleted)
                    percentageCompleted = percentageCompleted + 1
                Else
                    If percentageCompleted_ExportAllFolders = 1 Then
                        Me.statusUpdaterObject.MarqueeStyle = False
                    End If
                    Me.statusUpdaterObject.OnProcessStatusUpdate(objreport, AddToolStatus.percentageCompleted)
                    percentageCompleted_ExportAllFolders = percentageCompleted_ExportAllFolders + 1
                End If
            Next

            ' The closing message appears only in export mode and only when iscontrolfromcancel is
            ' False. It says full success unless the loop was left through the cancel branch.
            If objCompareModule.ExportRadioButton.Checked = True And iscontrolfromcancel = False Then
                If BoolHTMLReport = True Then
                    MessageBox.Show("The Reports are exported successfully.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("The partial amount of reports exported successfully.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        Catch excp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                             System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        Finally

        End Try
    End Sub

#End Region

End Class
