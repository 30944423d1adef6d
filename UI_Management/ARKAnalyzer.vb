' Drives a report-comparison workflow from a toolbar inside an MDI host form. The Comparison
' button first reloads the last-used product from applicationsettings.xml, then opens a modal
' CompareWizard. If the wizard is not cancelled, its selection and storage results are copied into
' this class's fields and passed to a display routine picked by the wizard's radio buttons. The
' separate-window routine opens one analyzer child window per stored result, builds a three-level
' report tree in it and syncs its record-type menu checks. Settings files are created with
' defaults by InitializeComparisonSettingsFile when absent, and failures throughout are written to
' the shared error log instead of being raised.
Imports ARK_Data_Management
Imports ARK_Analyzer_Library
Imports System.Data
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms


Imports VA = Pelvera.Office.Application
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.Application.Logging
Imports System.Xml


Partial Public Class ARKAnalyzer
    Implements TrackFilterClass
    Implements IProcessingDialog

    Implements DirectComparison

#Region "Private Variables"

    ''' <summary>
    ''' Public so the host form can add this strip to its own layout; the constructor fills it with
    ''' the Comparison and History buttons.
    ''' </summary>
    Public WithEvents analyzerStrip As New ToolStrip

    Private WithEvents analyzerStripButton As New ToolStripButton
    Private WithEvents HistoryButton As New ToolStripButton
    Private WithEvents filter As New ToolStripButton
    Private WithEvents export As New ToolStripButton
    Private WithEvents preview As New ToolStripButton

    Private newseperatorone As New ToolStripSeparator
    Private newseperatortwo As New ToolStripSeparator
    Private newseperatorthree As New ToolStripSeparator
    Private newseperatorfour As New ToolStripSeparator
    Private newseperatorfive As New ToolStripSeparator
    ''' <summary>
    ''' Held as Object and called late-bound, so the constructor accepts any host;
    ''' SeperateComparedReports uses it as the MDI parent and calls LayoutMdi on it.
    ''' </summary>
    Private mainFormObject As Object
    Private _sourceFilePath As String = String.Empty


    Private Const _FILE_PATH_COLUMN_ALIAS As String = "Compared Folder Name"
    Private Const _FOLDER_NAME_COLUMN_ALIAS As String = "Report Date and Time"

    Private _listOfPrimaryKeys As String()

    Private _listOfReferenceFileFieldNames As List(Of String)

    Private tabFilterCount As Integer

    Private _targetFile As String = String.Empty

    Private _targetfile1 As String = String.Empty

    ''' <summary>
    ''' Holds custom compare data set.
    ''' </summary>
    Public CustomCompareDataset As New DataSet

    ''' <summary>
    ''' A multi-character separator, which is unlikely to occur inside ordinary field text.
    ''' </summary>
    Public Const SPLIT_CHARACTER As String = "^&@*#"

    Dim objreportStorageInfo As New ReportStorageInfo
    Dim objreportSelectionInfo As New ReportSelectionInfo

    ''' <summary>
    ''' Reset to an empty list at the start of every wizard run; SeperateComparedReports walks it
    ''' and hands the same list to each window it opens.
    ''' </summary>
    Private storedComparedResult As New List(Of ReportSelectionInfo)
    Dim AddToolStatus As ProgressStatus = New ProgressStatus

    Private isApplicationClosed As Boolean = False

    Private iscontrolfromcancel As Boolean = False
    Private m_ChildFormNumber As Int32 = 0
    Friend percentageCompleted As Integer = 0
    Friend _processIndex As Double = 0
    ''' <summary>
    ''' Upper bound of the progress scale used with _processIndex, so 100 means complete.
    ''' </summary>
    Friend processIndexMax As Double = 100
    Friend totalFolderCount As Long = 0
    Friend totalFileCount As Long = 0
    Friend innerProcessIndex As Double
    Private _IsProcessedCanceled As Boolean = False
    Private Const _ADDED_TYPE As String = "Added"
    Private Const _DELETED_TYPE As String = "Deleted"
    Private Const _MODIFIED_TYPE As String = "Modified"
    ''' <summary>
    ''' Display text of the all-records option; GetItemsSelected maps it to the "Show All" menu
    ''' item, whose text differs.
    ''' </summary>
    Private Const _EXPORTALL_TYPE As String = "All Records"

    Private _comparetype As String = String.Empty
    Public _PastProduct As String = String.Empty

#End Region

#Region "Properties"
    Public WithEvents statusUpdaterObject As Pelvera.Office.Application.UI.ProcessStatusUpdater = _
    New Pelvera.Office.Application.UI.ProcessStatusUpdater(True)

    Public WithEvents ExportStatusUpdater As Pelvera.Office.Application.UI.ProcessStatusUpdater = _
    New Pelvera.Office.Application.UI.ProcessStatusUpdater(False)

#End Region

#Region "Constructors"

    Dim objCompareModule As New CompareWizard
    ''' <summary>
    ''' Sets a wait cursor while the strip is built and restores the default cursor at the end. Only
    ''' the Comparison and History buttons go on the strip, with one separator between them. The
    ''' other buttons and separators are created with the fields but are not added here.
    ''' </summary>
    Public Sub New(ByVal parentForm As Object, Optional ByVal evaPeriod As Object = Nothing)
        Cursor.Current = Cursors.WaitCursor

        mainFormObject = parentForm
        analyzerStripButton.Text = "Comparison" : HistoryButton.Text = "History"
        analyzerStrip.Items.AddRange(New ToolStripItem() {analyzerStripButton, newseperatorone, HistoryButton})

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Product must be loaded before the wizard runs, because CompareWizardReports refuses to
    ''' continue when no product is set.
    ''' </summary>
    Private Sub analyzerStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles analyzerStripButton.Click
        LoadDatas()
        CompareWizardReports()

    End Sub

    ''' <summary>
    ''' Reads the settings file next to the executable, unlike the overload that takes a data path.
    ''' </summary>
    Private Sub LoadDatas()
        Dim xmlString As String = String.Empty
        Dim applicationDataSet As DataSet = New DataSet()
        Try
            If File.Exists(Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")) Then
                applicationDataSet.ReadXml(Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml"))
                If applicationDataSet.Tables.Contains("Product") Then
                    ' DataTableCollection falls back to a case-insensitive lookup, so "product"
                    ' finds the "Product" table.
                    If applicationDataSet.Tables("product").Columns.Contains("LastusedProduct") Then
                        ' Reads column 0 of row 0 rather than the column by name, so it relies on
                        ' LastusedProduct being the first column. An empty table throws here, and
                        ' the error is logged with Product left unchanged.
                        Product = applicationDataSet.Tables("Product").Rows(0)(0).ToString()
                    End If
                End If

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Creates missing settings files under the given path without touching files that already
    ''' exist. A new applicationsettings.xml gets one Product row with "CUSTOM" and one
    ''' LastUsedFolder row with "Desktop". LoadDatas can then read a product on first run.
    ''' </summary>
    Public Sub InitializeComparisonSettingsFile(ApplicationDataPath As String)
        Dim objcomparisonsettingsDataSet As New DataSet
        Dim objapplicationDataSet As New DataSet
        Try


            If Not File.Exists(Path.Combine(ApplicationDataPath, "ComparisonSettings.xml")) Then


                ' Writing an empty DataSet produces a valid XML file with no tables, so later
                ' reads succeed.
                objapplicationDataSet.WriteXml(Path.Combine(ApplicationDataPath, "ComparisonSettings.xml"))

            End If

            If Not File.Exists(Path.Combine(ApplicationDataPath, "applicationsettings.xml")) Then
                ' The empty file is written first and then read back so the default tables are
                ' built on a DataSet loaded from that file, which is then written out again.
                objcomparisonsettingsDataSet.WriteXml(Path.Combine(ApplicationDataPath, "applicationsettings.xml"))
                objcomparisonsettingsDataSet = Nothing
                Dim applicationDataset As New DataSet
                applicationDataset.ReadXml(Path.Combine(ApplicationDataPath, "applicationsettings.xml"))
                If Not applicationDataset.Tables.Contains("Product") Then
                    applicationDataset.Tables.Add("Product")
                End If
                If Not applicationDataset.Tables.Contains("LastUsedFolder") Then
                    applicationDataset.Tables.Add("LastUsedFolder")
                End If
                If Not applicationDataset.Tables("Product").Columns.Contains("LastusedProduct") Then
                    applicationDataset.Tables("Product").Columns.Add("LastusedProduct")
                End If
                Dim rowProduct As DataRow = applicationDataset.Tables("Product").NewRow()
                rowProduct("LastusedProduct") = "CUSTOM"
                applicationDataset.Tables("Product").Rows.Add(rowProduct)
                rowProduct = Nothing
                If Not applicationDataset.Tables("LastUsedFolder").Columns.Contains("Folder") Then
                    applicationDataset.Tables("LastUsedFolder").Columns.Add("Folder")
                End If
                Dim rowFolder As DataRow = applicationDataset.Tables("LastUsedFolder").NewRow()
                rowFolder("Folder") = "Desktop"
                applicationDataset.Tables("LastUsedFolder").Rows.Add(rowFolder)
                rowFolder = Nothing
                ' AcceptChanges marks the new rows as unchanged, so WriteXml saves them as plain
                ' current data.
                applicationDataset.AcceptChanges()
                applicationDataset.WriteXml(Path.Combine(ApplicationDataPath, "applicationsettings.xml"))
                applicationDataset = Nothing

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Same as the parameterless LoadDatas but reads applicationsettings.xml from the given folder,
    ''' for example the one InitializeComparisonSettingsFile prepared.
    ''' </summary>
    Private Sub LoadDatas(ApplicationDataPath As String)
        Dim xmlString As String = String.Empty
        Dim applicationDataSet As DataSet = New DataSet()
        Try
            If File.Exists(Path.Combine(ApplicationDataPath, "applicationsettings.xml")) Then
                applicationDataSet.ReadXml(Path.Combine(ApplicationDataPath, "applicationsettings.xml"))
                If applicationDataSet.Tables.Contains("Product") Then
                    If applicationDataSet.Tables("product").Columns.Contains("LastusedProduct") Then
                        Product = applicationDataSet.Tables("Product").Rows(0)(0).ToString()
                    End If
                End If

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

    End Sub
#End Region

#Region "Compare To Eva"

    ''' <summary>
    ''' This method is used to compare target files with reference files.
    ''' </summary>
    Sub CompareWizardReports(Optional ByVal objComparisonWizard As CompareWizard = Nothing)
        ' Any failure here is logged rather than raised, so a broken wizard run ends silently for
        ' the caller.
        Try
            Try
                statusUpdaterObject.MarqueeStyle = True
                ' A new list per run, so results from an earlier comparison never reach the
                ' windows opened now.
                storedComparedResult = New List(Of ReportSelectionInfo)
                ' A fresh selection object is given to the wizard, so its cancel flag and chosen
                ' folders start clean on each run.
                Dim objreportSelectioninfFotwizard As New ReportSelectionInfo
                If objComparisonWizard Is Nothing Then
                    objComparisonWizard = New CompareWizard()
                End If

                objComparisonWizard.ReportSelectionInfoObject = objreportSelectioninfFotwizard
                If Not ModFunction.Product Is Nothing Then
                    ' Modal: execution waits here until the wizard closes, and only then is its
                    ' cancel flag read.
                    objComparisonWizard.ShowDialog()
                    If Not objComparisonWizard.ReportSelectionInfoObject.iscanceled Then
                        objComparisonWizard.Hide()
                        objreportSelectionInfo = objComparisonWizard.ReportSelectionInfoObject


                        objreportStorageInfo = objComparisonWizard.objReportStorageInfo
                        objCompareModule = objComparisonWizard
                        ' All three checks must pass: at least one stored report, an absolute
                        ' report path, and at least one target folder. Otherwise the run ends with
                        ' no window and no progress display.
                        If objreportStorageInfo.StoreReport.Count > 0 AndAlso Not objreportStorageInfo.AbsoluteReport Is Nothing AndAlso objreportSelectionInfo.GetTargetFolder.Count > 0 Then

                            ' The progress display is started against the host form before any
                            ' window is built.
                            statusUpdaterObject.StartProcess(mainFormObject, "", Nothing)
                            If objComparisonWizard.ExportRadioButton.Checked Then
                            ElseIf objComparisonWizard.ShowSeperateRadioButton.Checked Then
                                SeperateComparedReports(objComparisonWizard)

                            ElseIf objComparisonWizard.ShowOutputRadioButton.Checked Then
                                UnifyComparedReports(objComparisonWizard)
                            End If

                        End If
                    Else
                    End If
                Else
                    MessageBox.Show("Please select a product to compare the reports.", "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            Catch ex As Exception

                ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
            End Try
        Finally

        End Try


    End Sub

    ''' <summary>
    ''' For each stored result, merges the wizard's reference files into it, opens an analyzer
    ''' window and adds the report to that window's tree.
    ''' </summary>
    Private Sub SeperateComparedReports(ByVal objcomparisonWindow As CompareWizard)
        Dim analyzerWindow As AnalyzerWindowfrm = Nothing
        Dim reportParentName As String = String.Empty
        Dim reportGrandParentName As String = String.Empty
        Try
            For Each objEachComparedReports As ReportSelectionInfo In storedComparedResult
                ' Adds only reference files the result lacks, so repeated runs do not duplicate
                ' entries.
                For Each eachRef As String In objreportStorageInfo.Referencefile
                    If Not objEachComparedReports.GetReferenceFile.Contains(eachRef) Then
                        objEachComparedReports.GetReferenceFile.Add(eachRef)
                    End If

                Next

                ' In VB string comparison Nothing equals "", so the first test already rejects a
                ' Nothing path without throwing.
                If objEachComparedReports.AbsoluteReferenceFile <> "" AndAlso objEachComparedReports.AbsoluteReferenceFile IsNot Nothing Then

                    analyzerWindow = New AnalyzerWindowfrm(objEachComparedReports)
                    analyzerWindow.Text = "ARK Analyzer Tool - " & objEachComparedReports.AbsoluteReport
                    ApplyRecordsToActiveWindowGrid(objEachComparedReports, objcomparisonWindow.RecordTypeComboBox.SelectedItem.ToString(), analyzerWindow)
                    analyzerWindow.MdiParent = mainFormObject
                    ' Cascading after each window is attached keeps every new child window visible
                    ' in the MDI parent.
                    mainFormObject.LayoutMdi(MdiLayout.Cascade)
                    analyzerWindow.StoreComparedResult = storedComparedResult
                    analyzerWindow.GetItemsSelected(objcomparisonWindow.RecordTypeComboBox.SelectedItem.ToString())
                    analyzerWindow.Show()

                End If

                ' analyzerWindow is declared outside the loop, so a result with no absolute
                ' reference file adds its tree nodes to the window made for an earlier result. A
                ' result is skipped only while no window has been created yet.
                If analyzerWindow Is Nothing Then Continue For

                reportParentName = String.Empty

                reportParentName = Getparent(objEachComparedReports.AbsoluteReport)
                reportGrandParentName = GetRootparent(reportParentName)

                ' Tree keys join Product with the folder name, for example "CUSTOM" and "A" give
                ' "CUSTOMA". The ContainsKey checks keep each level from being added twice.
                If Not analyzerWindow.tvwreports.Nodes.ContainsKey(Product & reportGrandParentName) Then
                    analyzerWindow.tvwreports.Nodes.Add((Product & reportGrandParentName), reportGrandParentName)

                End If


                If Not analyzerWindow.tvwreports.Nodes(Product & reportGrandParentName).Nodes.ContainsKey(Product & reportParentName) Then
                    analyzerWindow.tvwreports.Nodes(Product & reportGrandParentName).Nodes.Add((Product & reportParentName), reportParentName)
                End If


                ' Leaf keys use a fixed prefix plus the full report path, so two reports with the
                ' same file name in different folders stay separate nodes.
                If Not analyzerWindow.tvwreports.Nodes(Product & reportGrandParentName).Nodes(Product & reportParentName).Nodes.ContainsKey("Child nodes" & objEachComparedReports.AbsoluteReport) Then
                    analyzerWindow.tvwreports.Nodes(Product & reportGrandParentName).Nodes(Product & reportParentName).Nodes.Add("Child nodes" & objEachComparedReports.AbsoluteReport, objEachComparedReports.AbsoluteReport)

                End If

                ' Selects the first report under the parent folder, which may be an earlier report
                ' rather than the one just added.
                analyzerWindow.tvwreports.SelectedNode = analyzerWindow.tvwreports.Nodes(Product & reportGrandParentName).Nodes(Product & reportParentName).FirstNode

            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            ' Passing 0 to LockWindowUpdate releases any drawing lock, so the windows repaint even
            ' when the loop stops on an exception.
            Win32.LockWindowUpdate(0)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the drop-down item whose text matches the chosen record type and unchecks the rest,
    ''' in both result menus of the given window. Returns True when both loops finish. If an
    ''' exception is logged, result is never assigned and the Boolean default False is returned.
    ''' </summary>
    Private Function GetItemsSelected(ByVal selectedItem As Object, ByVal objComparedWindow As AnalyzerWindowfrm) As Boolean
        Dim isRecordFound As Boolean = False
        Dim result As Boolean
        Try
            If selectedItem.ToString() = _EXPORTALL_TYPE Then
                selectedItem = "Show All"
            End If
            ' This loop unchecks items that don't match and checks the matching item. The second
            ' loop sets exactly one item checked in the other menu.
            For Each [each] As Object In objComparedWindow.ShowResultsToolStripMenuItem.DropDownItems

                If [each].ToString() = selectedItem.ToString() Then
                    [each].checked = True
                Else
                    [each].checked = False
                End If
            Next
            ' If no item text matches, every item in this menu ends up unchecked.
            For Each [each] As Object In objComparedWindow.ShowResults.DropDownItems
                If [each].ToString() = selectedItem.ToString() Then
                    [each].checked = True
                Else
                    [each].checked = False
                End If
            Next


            isRecordFound = True
            result = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
            isRecordFound = False
        End Try
        Return result
    End Function



#End Region
End Class
