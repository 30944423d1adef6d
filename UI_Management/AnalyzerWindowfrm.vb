' Shows the results of comparing a reference file with a target file in a grid. The constructor
' takes optional report selection info and copies the primary key and reference field-name lists
' from ModFunction. ShowGridView then records the file identifiers, the error log path and the
' output path, checks the output for data, and runs FilterData before it enables sorting on all
' columns. The remaining fields track processing progress and status for the processing dialog
' interface.
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports Pelvera.Office.Application.Logging
Imports Pelvera.Office.Application.UI
Imports ARK_Data_Management
Imports ARK_Analyzer_Library

Partial Public Class AnalyzerWindowfrm
    Inherits System.Windows.Forms.Form
    Implements TrackFilterClass, IProcessingDialog
#Region "Module Variables"
    Private _isDataAvailable As Boolean = False

    ''' <summary>
    ''' The export folder sits under the directory the application runs from.
    ''' </summary>
    Friend _exportpath As String = My.Application.Info.DirectoryPath & "\Export"
    Private isSummaryWindowActivated As Boolean = False
    Private compareAllCount As Integer = 0
    Private isTextChanged As Boolean = False
    Private resultDataTable As New DataTable
    Private isHistoryActivated As Boolean = False
    Private filteredDataset As New DataSet
    Private _referenceFile As String = String.Empty
    Private _targetFile As String = String.Empty
    Private _outputFile As String = String.Empty
    Private _targetFileList As New List(Of String)
    Private _targetFolders As New List(Of String)
    Private isFormActivated As Boolean = False
    Private _IsProcessedCanceled As Boolean = False
    Private queryFilter As String = String.Empty
    ''' <summary>
    ''' New Integer starts this at 0.
    ''' </summary>
    Friend percentageCompleted As New Integer
    Friend _processIndex As Double = 0
    Friend processIndexMax As Double = 100
    Friend totalFolderCount As Long = 0
    Friend totalFileCount As Long = 0
    Friend WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    Private ComparedStatus As ProgressStatus = New ProgressStatus
    Private activateContextMenuItems As Boolean = False
    Public _ComparedResource As String = String.Empty
    Public _IsExtraColumn As Boolean = False
    Dim isAlreadyactivated As Boolean = False
#End Region

#Region "Form Events"

    ''' <summary>
    ''' Contructs the Analyzer Window object,
    ''' call the desinger form
    ''' get the list of primary key fields
    ''' and the source file path
    ''' </summary>
    ''' <param name="resultInfo"></param>
    ''' <remarks></remarks>
    Public Sub New(Optional ByVal resultInfo As ReportSelectionInfo = Nothing)

        InitializeComponent()

        objReportSelectionInfo = resultInfo
        _listOfPrimaryKeys = ModFunction._primaryKeysList
        _listOfReferenceFileFieldNames = ModFunction._listOfReferenceFileFieldName

        ' _outputFile is still String.Empty during construction, so _sourceFilePath starts empty
        ' until ShowGridView assigns it.
        _sourceFilePath = _outputFile

    End Sub

#End Region

#Region "Form Methods"

    ''' <summary>
    ''' Returns True only when an output file is given and FilterData succeeds. It otherwise returns
    ''' the default False, including when outputFile is Nothing.
    ''' </summary>
    Public Function ShowGridView(ByVal referenceFilePath As String, ByVal targetFilePath As String, ByVal errorLogFilePath As String, _
                       Optional ByVal outputFile As String = Nothing) As Boolean
        Try
            _sourceFilePath = outputFile
            ' The prefixes keep the reference and target identifiers distinct even when both paths
            ' are equal.
            _referenceFileID = "Reference-" & referenceFilePath
            _targetFileID = "Target-" & targetFilePath
            _errorLogFilePath = errorLogFilePath
            ' The key lists are read again here, so changes made in ModFunction after construction
            ' are picked up.
            _listOfPrimaryKeys = ModFunction._primaryKeysList
            _listOfReferenceFileFieldNames = ModFunction._listOfReferenceFileFieldName
            If _sourceFilePath IsNot Nothing Then
                ' Data availability is recorded before filtering. A failed filter leaves sorting
                ' disabled and returns False.
                _isDataAvailable = HasData(_sourceFilePath)
                If FilterData(tabFilterCount, Nothing) = True Then
                    EnableSortingOnAllColumns()
                    Return True
                End If
            End If

        Catch ex As Exception
            ShowGridView = False
            ' The log entry's source is "ARKAT-" plus the declaring type's full name, followed by
            ' the method name, Err.Number and the exception message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & Reflection.MethodBase.GetCurrentMethod.ReflectedType.FullName, Reflection.MethodBase.GetCurrentMethod.Name, _
            Err.Number, ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' displays the comparison status in the window
    ''' it is currently disabled
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowCompareStatus()


    End Sub

    ''' <summary>
    ''' hides the comparison status panel in the window
    ''' it is currently disabled
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SendBackCompareStatusPanel()

    End Sub

#End Region

#Region "Form Controls Event Method"
#End Region


End Class
