' Builds exported reports from compared-record tables and stores per-product report settings in
' XML files under either a given data path or the application directory. ExportComparedReports
' turns the chosen record type into a report: it builds header text from the reference and target
' folders, shortens file-path cells to bare file names, then loads and exports the viewer.
' SetReportInfo first calls InitializeComparisonSettingsFile and SetProductName, which saves the
' previous product in _PastProduct, then appends a row of lines-to-remove, report name and
' Key1..KeyN columns to a table named after the product. Every XML change reads the whole file
' into a DataSet, edits it and writes it back, and a missing file is skipped. The Removetable
' overloads drop the "CUSTOM" table from both settings files and clear result files when a
' compared-files list exists.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ReportViewer.Manager
Imports ARK_Data_Management
Imports ARK_Data_Management.Constants
Imports ARK_Data_Management.CMGetDelimiter
Imports ARK_Data_Management.DataMaintenance

Imports Microsoft.Win32
Imports Pelvera.Office.Application.Data

Imports System.Reflection
Imports System.Collections.Generic
Imports ARK_Data_Management.Settings
Imports ARK_Data_Management.Export


Partial Public Class ARKAnalyzer
    Implements TrackFilterClass
    Implements IProcessingDialog
    Implements DirectComparison




#Region "Const"

#End Region



#Region "Constants"
#End Region


#Region "Export Functions"


#Region "Export Compared files"
    'Export Function for compared reports  -New added on 15'11' 2010'
    Private Sub ExportComparedReports(ByVal sourcemodule As CompareWizard, ByVal objReportSelectionInfo As ReportSelectionInfo)
        Dim strReferenceFolder As String = String.Empty
        Dim strtargetfolder As String = String.Empty
        Dim objReportViewerRef As Pelvera.ReportViewer.Manager.Main = Nothing
        Dim strRecordType As String = String.Empty

        Try

            ' The combo text is mapped to a table name in ComparedDataset; if the selection
            ' matches none of the four cases, strRecordType stays empty.
            If sourcemodule.RecordTypeComboBox.SelectedItem = "Added Records" Then
                strRecordType = _ADDED_TYPE
            ElseIf sourcemodule.RecordTypeComboBox.SelectedItem = "Deleted Records" Then
                strRecordType = _DELETED_TYPE
            ElseIf sourcemodule.RecordTypeComboBox.SelectedItem = "Modified Records" Then
                strRecordType = _MODIFIED_TYPE
            ElseIf sourcemodule.RecordTypeComboBox.SelectedItem = _EXPORTALL_TYPE Then
                strRecordType = _EXPORTALL_TYPE
            End If
            ' Only the first reference folder is used, shown as name(parent), e.g. "C:\Data\Run1"
            ' gives "Run1(C:\Data)".
            strReferenceFolder = System.IO.Path.GetFileName(objreportStorageInfo.ReferenceFolder(0)) & "(" & System.IO.Path.GetDirectoryName(objreportStorageInfo.ReferenceFolder(0)) & ")"
            ' Each target folder is appended in the same form with a line break after it, e.g.
            ' "Run2(C:\Data)" + vbCrLf + "Run3(D:\X)" + vbCrLf, so the header value always ends
            ' with a line break.
            For Each eachfolder As String In objReportSelectionInfo.GetTargetFolder
                strtargetfolder = strtargetfolder & System.IO.Path.GetFileName(eachfolder) & "(" & System.IO.Path.GetDirectoryName(eachfolder) & ")" & vbCrLf
            Next


            'create ReportViewer instance  for Reports
            objReportViewerRef = New Pelvera.ReportViewer.Manager.Main("ARK Analyzer Tool", "1.0", "ARK Analyzer Tool", My.Application.Info.DirectoryPath, " _logFileName", False, "", 110, False, False, True, False)


            If Not objReportViewerRef Is Nothing Then

                objReportViewerRef.AddReportHeader("Report Name", objReportSelectionInfo.AbsoluteReport)
                ' When CompareResource is set it names the compared unit in the headers, e.g.
                ' "File" gives "Reference File" and "Compared File(s)".
                If Not objReportSelectionInfo.CompareResource Is Nothing Then
                    objReportViewerRef.AddReportHeader("Reference" & Space(1) & objReportSelectionInfo.CompareResource, strReferenceFolder)
                    objReportViewerRef.AddReportHeader("Compared" & Space(1) & objReportSelectionInfo.CompareResource & "(s)", strtargetfolder)
                Else
                    objReportViewerRef.AddReportHeader("Reference", strReferenceFolder)
                    objReportViewerRef.AddReportHeader("Compared", strtargetfolder)

                End If
                ' Export-all takes its table from CollectAllChangesComparedRecords and adds no
                ' RECORD TYPE header; the other types use their own table from ComparedDataset.
                If strRecordType = _EXPORTALL_TYPE Then
                    objReportViewerRef.CreateReportUsingDataTable(CollectAllChangesComparedRecords(objReportSelectionInfo))
                Else
                    'report header
                    If sourcemodule.RecordTypeComboBox.SelectedItem = "Added Records" Then
                        objReportViewerRef.AddReportHeader("RECORD TYPE", "ADDED RECORDS")
                        ' Rows are changed in place in the shared ComparedDataset, so the
                        ' shortened value stays for anything that reads the table later. Column 0
                        ' is read as the full path, e.g. "C:\Data\Run1\a.csv" becomes "a.csv". A
                        ' DBNull in column 0 makes CStr throw, which ends the export in the Catch.
                        If objReportSelectionInfo.ComparedDataset.Tables(_ADDED_TYPE).Rows.Count > 0 Then
                            For Each drAdded As DataRow In objReportSelectionInfo.ComparedDataset.Tables(_ADDED_TYPE).Rows
                                Dim strvalue As String = CStr(drAdded(0))
                                drAdded(_FILE_PATH_COLUMN_ALIAS) = System.IO.Path.GetFileName(strvalue)
                            Next
                        End If
                    End If

                    ' Same rewrite as for added records, applied to the deleted-records table.
                    If sourcemodule.RecordTypeComboBox.SelectedItem = "Deleted Records" Then
                        objReportViewerRef.AddReportHeader("RECORD TYPE", "DELETED RECORDS")
                        If objReportSelectionInfo.ComparedDataset.Tables(_DELETED_TYPE).Rows.Count > 0 Then
                            For Each drdeleted As DataRow In objReportSelectionInfo.ComparedDataset.Tables(_DELETED_TYPE).Rows
                                Dim strvalue As String = CStr(drdeleted(0))
                                drdeleted(_FILE_PATH_COLUMN_ALIAS) = System.IO.Path.GetFileName(strvalue)
                            Next
                        End If
                    End If

                    ' Same rewrite as for added records, applied to the modified-records table.
                    If sourcemodule.RecordTypeComboBox.SelectedItem = "Modified Records" Then
                        objReportViewerRef.AddReportHeader("RECORD TYPE", "MODIFIED RECORDS")
                        If objReportSelectionInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows.Count > 0 Then
                            For Each drModified As DataRow In objReportSelectionInfo.ComparedDataset.Tables(_MODIFIED_TYPE).Rows
                                Dim strvalue As String = CStr(drModified(0))
                                drModified(_FILE_PATH_COLUMN_ALIAS) = System.IO.Path.GetFileName(strvalue)
                            Next
                        End If
                    End If

                    ' The table passed here is the one just rewritten, chosen by the record type
                    ' mapped at the start.
                    objReportViewerRef.CreateReportUsingDataTable(objReportSelectionInfo.ComparedDataset.Tables(strRecordType))
                End If

                ' The viewer must be loaded after headers and data are added and before Export is
                ' called.
                objReportViewerRef.LoadReportViewer()
                ' Output goes to an "Export" folder under the chosen path. The file name joins
                ' AbsoluteReport with the name of the target file's parent folder, e.g. "Summary"
                ' and "C:\Out\Run2\r.csv" give "SummaryRun2". The format string comes straight
                ' from FormatComboBox.
                objReportViewerRef.Export(System.IO.Path.Combine(sourcemodule.ExportPathTextBox.Text, "Export"), objReportSelectionInfo.AbsoluteReport + System.IO.Path.GetFileName(System.IO.Path.GetDirectoryName(objReportSelectionInfo.AbsoluteTargetFile)), sourcemodule.FormatComboBox.SelectedItem.ToString, False, "")
            End If

        Catch ex As Exception
            ' Any failure while building or exporting is logged with the class and method name and
            ' the VB Err number and description; nothing is rethrown to the caller.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)
        Finally

        End Try
    End Sub
#End Region

#End Region


    ''' <summary>
    ''' Settings go into two files under Appdatapath, and each file is changed only if it already
    ''' exists. The call to InitializeComparisonSettingsFile comes before any read, and the product
    ''' is recorded through SetProductName before the report row is added.
    ''' </summary>
    Public Sub SetReportInfo(ByVal Lines_To_Remove As Long, ByVal Reportname As String, ByVal primarykey As List(Of String), ByVal Appdatapath As String, Optional ByVal Productname As String = "CUSTOM", Optional ByVal RootNodeName As String = "User-Defined", Optional ByVal subNodeName As String = "Custom Reports") Implements DirectComparison.SetReportInfo

        Dim ds As New DataSet
        Dim dsappset As New DataSet
        Dim myTable As New DataTable
        Dim appsettingTable As New DataTable
        Try
            InitializeComparisonSettingsFile(Appdatapath)
            SetProductName(Productname, Appdatapath)

            If File.Exists(Appdatapath & "\" & "ComparisonSettings.xml") Then
                ds.ReadXml(Appdatapath & "\" & "ComparisonSettings.xml")

                myTable.Clear()
                ' The table is named after the product, so each product's reports are kept as a
                ' separate table and element group in the XML.
                myTable.TableName = Productname

                myTable.Columns.Add("No_Of_Lines_To_Be_Removed")
                myTable.Columns.Add("Report")
                ' One column is added per key, named Key1..KeyN. For example, keys {"ID","Name"}
                ' give the columns No_Of_Lines_To_Be_Removed, Report, Key1, Key2 and the row
                ' [Lines_To_Remove, Reportname, "ID", "Name"].
                For i As Long = 1 To primarykey.Count
                    myTable.Columns.Add("Key" & i)
                Next

                myTable.Rows.Add()
                myTable.Rows(myTable.Rows.Count - 1).Item(0) = Lines_To_Remove
                myTable.Rows(myTable.Rows.Count - 1).Item(1) = Reportname
                Dim j As Integer = 2
                For Each key As String In primarykey
                    myTable.Rows(myTable.Rows.Count - 1).Item(j) = key.ToString
                    j = j + 1
                    ' Keys start at index 2, after the two fixed columns, so j reaches Count+2
                    ' exactly after the last key is written.
                    If j = primarykey.Count + 2 Then Exit For
                Next

                ' Merge appends the new row to an existing product table and adds any Key columns
                ' that table lacks, so calling this again for the same product adds more rows
                ' rather than replacing the old one.
                If Not (ds.Tables.Contains(myTable.TableName)) Then
                    ds.Tables.Add(myTable)
                Else
                    ds.Tables(myTable.TableName).Merge(myTable)
                End If
                ' The whole DataSet is written back, replacing the file's previous content.
                ds.WriteXml(Appdatapath & "\" & "ComparisonSettings.xml")
            End If

            ' applicationsettings.xml holds the same data plus RootCategory and Category, which
            ' carry the tree node names passed in.
            If File.Exists(Appdatapath & "\" & "applicationsettings.xml") Then

                dsappset.ReadXml(Appdatapath & "\" & "applicationsettings.xml")

                appsettingTable.Clear()

                appsettingTable.TableName = Productname

                appsettingTable.Columns.Add("No_Of_Lines_To_Be_Removed")
                appsettingTable.Columns.Add("RootCategory")

                appsettingTable.Columns.Add("Category")

                appsettingTable.Columns.Add("Report")
                For i As Long = 1 To primarykey.Count
                    appsettingTable.Columns.Add("Key" & i)
                Next

                appsettingTable.Rows.Add()
                appsettingTable.Rows(appsettingTable.Rows.Count - 1).Item(0) = Lines_To_Remove
                appsettingTable.Rows(appsettingTable.Rows.Count - 1).Item(1) = RootNodeName
                appsettingTable.Rows(appsettingTable.Rows.Count - 1).Item(2) = subNodeName
                appsettingTable.Rows(appsettingTable.Rows.Count - 1).Item(3) = Reportname
                ' Keys start at index 4 here, after the four fixed columns, e.g. a single key "ID"
                ' lands in Key1 at index 4.
                Dim j As Integer = 4
                For Each key As String In primarykey
                    appsettingTable.Rows(appsettingTable.Rows.Count - 1).Item(j) = key.ToString
                    j = j + 1
                    If j = primarykey.Count + 4 Then Exit For
                Next

                ' Same add-or-merge rule as for ComparisonSettings.xml, so rows for one product
                ' build up across calls.
                If Not (dsappset.Tables.Contains(appsettingTable.TableName)) Then
                    dsappset.Tables.Add(appsettingTable)
                Else
                    dsappset.Tables(appsettingTable.TableName).Merge(appsettingTable)
                End If
                dsappset.WriteXml(Appdatapath & "\" & "applicationsettings.xml")
            End If

        Catch ex As System.Exception
        Finally
            ' The empty Catch means a read, merge or write failure in either file ends the method
            ' silently; the DataSets and tables are disposed either way.
            ds.Dispose()
            dsappset.Dispose()
            myTable.Dispose()
            appsettingTable.Dispose()

        End Try
    End Sub


    'Sub routine to set Report details in appring to the user's input
    'Paramters
    'Lines_To_Remove: Lines to remove for the report to be stored
    'Reportname : Report name
    'primary key: Column name from the report to be picked as link
    Private Sub SetReportInfo_orginal(ByVal Lines_To_Remove As Long, ByVal Reportname As String, ByVal primarykey As List(Of String), Optional ByVal Productname As String = "CUSTOM", Optional ByVal RootNodeName As String = "User-Defined", Optional ByVal subNodeName As String = "Custom Reports")


        Dim ds As New DataSet

        Dim dsappset As New DataSet


        Dim myTable As New DataTable

        Dim appsettingTable As New DataTable

        Try

            ' Same steps as SetReportInfo, but the files are read from and written to the
            ' application directory, and InitializeComparisonSettingsFile is not called first.
            SetProductName_orginal(Productname)

            If File.Exists(My.Application.Info.DirectoryPath & "\" & "ComparisonSettings.xml") Then
                ds.ReadXml(My.Application.Info.DirectoryPath & "\" & "ComparisonSettings.xml")

                myTable.Clear()
                myTable.TableName = Productname

                myTable.Columns.Add("No_Of_Lines_To_Be_Removed")
                myTable.Columns.Add("Report")
                For i As Long = 1 To primarykey.Count
                    myTable.Columns.Add("Key" & i)
                Next


                myTable.Rows.Add()
                myTable.Rows(myTable.Rows.Count - 1).Item(0) = Lines_To_Remove
                myTable.Rows(myTable.Rows.Count - 1).Item(1) = Reportname
                Dim j As Integer = 2
                For Each key As String In primarykey
                    myTable.Rows(myTable.Rows.Count - 1).Item(j) = key.ToString
                    j = j + 1
                    ' Same end condition as in SetReportInfo: j equals Count+2 right after the
                    ' last key is stored.
                    If j = primarykey.Count + 2 Then Exit For
                Next

                If Not (ds.Tables.Contains(myTable.TableName)) Then
                    ds.Tables.Add(myTable)
                Else
                    ds.Tables(myTable.TableName).Merge(myTable)
                End If
                ds.WriteXml(My.Application.Info.DirectoryPath & "\" & "ComparisonSettings.xml")
            End If



            If File.Exists(My.Application.Info.DirectoryPath & "\" & "applicationsettings.xml") Then

                dsappset.ReadXml(My.Application.Info.DirectoryPath & "\" & "applicationsettings.xml")

                appsettingTable.Clear()

                appsettingTable.TableName = Productname

                appsettingTable.Columns.Add("No_Of_Lines_To_Be_Removed")
                appsettingTable.Columns.Add("RootCategory")

                appsettingTable.Columns.Add("Category")

                appsettingTable.Columns.Add("Report")
                For i As Long = 1 To primarykey.Count
                    appsettingTable.Columns.Add("Key" & i)
                Next

                appsettingTable.Rows.Add()
                appsettingTable.Rows(appsettingTable.Rows.Count - 1).Item(0) = Lines_To_Remove
                appsettingTable.Rows(appsettingTable.Rows.Count - 1).Item(1) = RootNodeName
                appsettingTable.Rows(appsettingTable.Rows.Count - 1).Item(2) = subNodeName
                appsettingTable.Rows(appsettingTable.Rows.Count - 1).Item(3) = Reportname
                Dim j As Integer = 4
                For Each key As String In primarykey
                    appsettingTable.Rows(appsettingTable.Rows.Count - 1).Item(j) = key.ToString
                    j = j + 1
                    If j = primarykey.Count + 4 Then Exit For
                Next

                If Not (dsappset.Tables.Contains(appsettingTable.TableName)) Then
                    dsappset.Tables.Add(appsettingTable)
                Else
                    dsappset.Tables(appsettingTable.TableName).Merge(appsettingTable)
                End If
                ' Settings are written back in full to the application directory copy of the file.
                dsappset.WriteXml(My.Application.Info.DirectoryPath & "\" & "applicationsettings.xml")
            End If

        Catch ex As System.Exception
        Finally
            ds.Dispose()
            dsappset.Dispose()
            myTable.Dispose()
            appsettingTable.Dispose()

        End Try


    End Sub

    ''' <summary>
    ''' Replaces the last used product in applicationsettings.xml and keeps the value it had in
    ''' _PastProduct. The file is rewritten only when a Product table with a LastusedProduct column
    ''' exists.
    ''' </summary>
    Public Sub SetProductName(ByVal product As String, ByVal appdatapath As String)
        Dim DS As New DataSet

        Try
            If File.Exists(Path.Combine(appdatapath, "applicationsettings.xml")) Then
                DS.ReadXml(Path.Combine(appdatapath, "applicationsettings.xml"))
                If DS.Tables.Contains("Product") Then
                    ' Table name lookups in a DataSet ignore case when only one table matches, so
                    ' "product" finds the "Product" table.
                    If DS.Tables("product").Columns.Contains("LastusedProduct") Then
                        ' The value is read from and written to the first cell of the first row.
                        ' An empty Product table makes Rows(0) throw, and the empty Catch swallows
                        ' it, so _PastProduct and the file stay unchanged.
                        _PastProduct = DS.Tables("Product").Rows(0)(0).ToString
                        DS.Tables("Product").Rows(0)(0) = product
                        DS.WriteXml(Path.Combine(appdatapath, "applicationsettings.xml"))
                    End If
                End If
            End If

        Catch ex As System.Exception
        Finally
            DS.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Same as SetProductName, but it works on the copy of applicationsettings.xml in the
    ''' application directory.
    ''' </summary>
    Private Sub SetProductName_orginal(ByVal product As String)
        Dim DS As New DataSet

        Try
            If File.Exists(Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")) Then
                DS.ReadXml(Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml"))
                If DS.Tables.Contains("Product") Then
                    If DS.Tables("product").Columns.Contains("LastusedProduct") Then
                        _PastProduct = DS.Tables("Product").Rows(0)(0).ToString
                        DS.Tables("Product").Rows(0)(0) = product
                        DS.WriteXml(Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml"))
                    End If
                End If
            End If

        Catch ex As System.Exception
        Finally
            DS.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Works in the application directory. The "CUSTOM" table is removed from both settings files,
    ''' and each file that exists is rewritten even when it had no such table.
    ''' </summary>
    Public Sub Removetable()

        Dim Compds As New DataSet

        Dim appsettingDs As New DataSet

        Try

            If File.Exists(My.Application.Info.DirectoryPath & "\" & "ComparisonSettings.xml") Then
                Compds.ReadXml(My.Application.Info.DirectoryPath & "\" & "ComparisonSettings.xml")

                If Compds.Tables.Contains("CUSTOM") Then
                    Compds.Tables.Remove("CUSTOM")
                End If
                Compds.WriteXml(My.Application.Info.DirectoryPath & "\" & "ComparisonSettings.xml")
            End If
            If File.Exists(My.Application.Info.DirectoryPath & "\" & "applicationsettings.xml") Then

                appsettingDs.ReadXml(My.Application.Info.DirectoryPath & "\" & "applicationsettings.xml")

                If appsettingDs.Tables.Contains("CUSTOM") Then
                    appsettingDs.Tables.Remove("CUSTOM")
                End If
                appsettingDs.WriteXml(My.Application.Info.DirectoryPath & "\" & "applicationsettings.xml")

            End If

            ' Result files are cleared only when both ComparedFilesList.xml and a Results folder
            ' exist. The list file is deleted first, then every top-level file in
            ' Resultfile_folder_Path.
            If File.Exists(My.Application.Info.DirectoryPath & "\" & "ComparedFilesList.xml") Then
                If Directory.Exists(My.Application.Info.DirectoryPath & "\" & "Results") Then
                    File.Delete(My.Application.Info.DirectoryPath & "\" & "ComparedFilesList.xml")

                    For Each foundFile As String In My.Computer.FileSystem.GetFiles(Resultfile_folder_Path)

                        ' Files are deleted permanently rather than sent to the Recycle Bin, and a
                        ' dialog appears only if a deletion fails.
                        My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    Next
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)

        Finally

            Compds.Dispose()

        End Try

    End Sub

    ''' <summary>
    ''' Same steps as Removetable() with no argument, also against the application directory.
    ''' </summary>
    Private Sub Removetable_orginal_4_5_2010()

        Dim Compds As New DataSet

        Dim appsettingDs As New DataSet


        Try


            If File.Exists(My.Application.Info.DirectoryPath & "\" & "ComparisonSettings.xml") Then
                Compds.ReadXml(My.Application.Info.DirectoryPath & "\" & "ComparisonSettings.xml")

                If Compds.Tables.Contains("CUSTOM") Then
                    Compds.Tables.Remove("CUSTOM")
                End If
                Compds.WriteXml(My.Application.Info.DirectoryPath & "\" & "ComparisonSettings.xml")
            End If
            If File.Exists(My.Application.Info.DirectoryPath & "\" & "applicationsettings.xml") Then

                appsettingDs.ReadXml(My.Application.Info.DirectoryPath & "\" & "applicationsettings.xml")

                If appsettingDs.Tables.Contains("CUSTOM") Then
                    appsettingDs.Tables.Remove("CUSTOM")
                End If
                appsettingDs.WriteXml(My.Application.Info.DirectoryPath & "\" & "applicationsettings.xml")

            End If

            If File.Exists(My.Application.Info.DirectoryPath & "\" & "ComparedFilesList.xml") Then
                If Directory.Exists(My.Application.Info.DirectoryPath & "\" & "Results") Then
                    File.Delete(My.Application.Info.DirectoryPath & "\" & "ComparedFilesList.xml")

                    ' Files are enumerated from Resultfile_folder_Path, not from the Results
                    ' folder checked on the line before.
                    For Each foundFile As String In My.Computer.FileSystem.GetFiles(Resultfile_folder_Path)

                        My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    Next
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)

        Finally

            Compds.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Same clean-up as Removetable(), but rooted at ApplicationDataPath.
    ''' </summary>
    Public Sub Removetable(ByVal ApplicationDataPath As String)

        Dim Compds As New DataSet

        Dim appsettingDs As New DataSet

        Try

            If File.Exists(ApplicationDataPath & "\" & "ComparisonSettings.xml") Then
                Compds.ReadXml(ApplicationDataPath & "\" & "ComparisonSettings.xml")

                If Compds.Tables.Contains("CUSTOM") Then
                    Compds.Tables.Remove("CUSTOM")
                End If
                Compds.WriteXml(ApplicationDataPath & "\" & "ComparisonSettings.xml")
            End If
            If File.Exists(ApplicationDataPath & "\" & "applicationsettings.xml") Then

                appsettingDs.ReadXml(ApplicationDataPath & "\" & "applicationsettings.xml")

                If appsettingDs.Tables.Contains("CUSTOM") Then
                    appsettingDs.Tables.Remove("CUSTOM")
                End If
                appsettingDs.WriteXml(ApplicationDataPath & "\" & "applicationsettings.xml")

            End If

            If File.Exists(ApplicationDataPath & "\" & "ComparedFilesList.xml") Then
                If Directory.Exists(ApplicationDataPath & "\" & "Results") Then
                    File.Delete(ApplicationDataPath & "\" & "ComparedFilesList.xml")

                    ' Here the files deleted come from the same Results folder whose existence was
                    ' just checked. GetFiles lists top-level files only, so subfolders and their
                    ' contents are kept.
                    For Each foundFile As String In My.Computer.FileSystem.GetFiles(ApplicationDataPath & "\" & "Results")

                        My.Computer.FileSystem.DeleteFile(foundFile, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
                    Next
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodBase.GetCurrentMethod().ReflectedType.FullName, MethodBase.GetCurrentMethod().Name, Err.Number, Err.Description)

        Finally

            Compds.Dispose()

        End Try

    End Sub
End Class
