Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Pelvera.Office.Application
Partial Public Class SavedFilter
       
       ''' <summary>
       ''' Saves one condition row per element of varConditions. Earlier rows with the same filter
       ''' name, report type, report ID and table name are replaced.
       ''' </summary>
       Private Sub SaveFilterConditionsFromArray(ByVal strDBName As String, ByVal strFilterName As String, ByVal strTableName As String, ByRef varConditions As Object, Optional ByVal strReportID As String = "", Optional ByVal ReportTypeValue As ReportTypeEnum = ReportTypeEnum.ReportTypeWebSiteStandardReport)
           '+++
           ' VISUAL BASIC VTUTOR WIZARD SUGGESTIONS
           ' A string or date or numeric constant is being used as an actual parameter.
           ' If the corresponding formal parameter is ByRef and the value is modified within
           ' the called procedure, a run-time error will result as strings and numerics are
           ' read only for ByRef actual parameters.
           ' If you encounter such runtime errors, define an appropriately typed variable,
           ' assign the constant to that variable and substitute the variable for the constant
           ' in the parameter list of the called procedure.
           '---
           Dim Ctr As Short
           Dim blnInTrans As Boolean
           Dim rs As Object
           Dim cnADODB As Object
           Try
               rs = Nothing
               cnADODB = CreateObject("ADODB.Connection")
               'UPGRADE_WARNING: Couldn't resolve default property of object cnADODB.Open. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
               cnADODB.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strDBName)
               ' State is nonzero only when the connection opened. The delete and inserts run
               ' only in that case.
               If cnADODB.State Then
                   cnADODB.BeginTrans()
                   blnInTrans = True
                   If Len(Trim(strFilterName)) > 0 Then
                       ' Old rows are removed before the new ones are added, but only when the
                       ' filter name is not blank. A blank name leaves earlier rows in place and
                       ' appends more. If a later insert fails, the delete is rolled back.
                       DeleteSavedFilterRows(cnADODB, "tblSavedFilterConditions", strFilterName, ReportTypeValue, strReportID, strTableName)
                   End If
                   'UPGRADE_WARNING: Couldn't resolve default property of object rs. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   rs = CreateObject("ADODB.Recordset")
                   ' The 1=2 condition returns no rows. The recordset is opened only to get the
                   ' table's columns for AddNew. 2 is adOpenDynamic and 3 is adLockOptimistic,
                   ' which let the new rows be written back.
                   rs.Open("Select * from [tblSavedFilterConditions] where 1=2", cnADODB, 2, 3)
                   If rs.State Then
                       ' An empty array has UBound -1, so no rows are added, but the old rows are
                       ' already deleted. Ctr is a Short, so more than 32768 conditions overflow.
                       ' A value that is not an array throws here. Both errors end in the log.
                       For Ctr = 0 To UBound(varConditions)
                           rs.AddNew()
                           rs("Filter Name") = strFilterName
                           rs("Table Name") = strTableName
                           ' Sno is one-based, so the element at index 0 is stored with Sno 1.
                           rs("Sno") = Ctr + 1
                           rs("Condition") = varConditions(Ctr)
                           ' Report ID is set only when it is not blank. Otherwise the column
                           ' keeps whatever the table gives a new row.
                           If Len(Trim(strReportID)) > 0 Then
                               rs("Report ID") = strReportID
                           End If
                           rs("Report Type") = ReportTypeValue
                           rs.Update()
                       Next
                       rs.Close()
                   End If
                   cnADODB.CommitTrans()
                   blnInTrans = False
                   'UPGRADE_WARNING: Couldn't resolve default property of object cnADODB.Close. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   cnADODB.Close()
               End If
           Catch ex As Exception
               ' Errors are logged with the method name, the rows rolled back and the error
               ' rethrown, so the caller can tell that the save failed.
               Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Description)
               If blnInTrans Then cnADODB.RollbackTrans()
               Throw
           Finally
               'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
               If Not rs Is Nothing Then
                   'UPGRADE_WARNING: Couldn't resolve default property of object rs.State. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   If rs.State Then rs.Close()
                   'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                   rs = Nothing
               End If
               'UPGRADE_NOTE: Object cnADODB may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
               If Not cnADODB Is Nothing Then
                   'UPGRADE_WARNING: Couldn't resolve default property of object cnADODB.State. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   If cnADODB.State Then cnADODB.Close()
                   'UPGRADE_NOTE: Object cnADODB may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                   cnADODB = Nothing
               End If
           End Try
       End Sub
	
	''' <summary>
	''' Works like the array version, but reads the conditions from the list box's item text.
	''' Each item's text may first be reduced by ParseFilterCondition.
	''' </summary>
	Private Sub SaveFilterConditions(ByVal strDBName As String, ByVal strFilterName As String, ByVal strTableName As String, ByRef objConditionsListBox As System.Windows.Forms.ListBox, Optional ByVal strReportID As String = "", Optional ByVal ReportTypeValue As ReportTypeEnum = ReportTypeEnum.ReportTypeWebSiteStandardReport)
           '+++
           ' VISUAL BASIC VTUTOR WIZARD SUGGESTIONS
           ' A string or date or numeric constant is being used as an actual parameter.
           ' If the corresponding formal parameter is ByRef and the value is modified within
           ' the called procedure, a run-time error will result as strings and numerics are
           ' read only for ByRef actual parameters.
           ' If you encounter such runtime errors, define an appropriately typed variable,
           ' assign the constant to that variable and substitute the variable for the constant
           ' in the parameter list of the called procedure.
           '---
           Dim strFieldValue As String
           Dim Ctr As Short
           Dim strConditionValueSelected As String
           Dim blnInTrans As Boolean
           Dim rs As Object
           Dim cnADODB As Object
           Try
               ' This is set once and not cleared for each item. It is read only when
               ' ParseFilterCondition returns True.
               strConditionValueSelected = ""
               rs = Nothing
               cnADODB = CreateObject("ADODB.Connection")
               'UPGRADE_WARNING: Couldn't resolve default property of object cnADODB.Open. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
               cnADODB.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strDBName)
               If cnADODB.State Then
                   cnADODB.BeginTrans()
                   blnInTrans = True
                   If Len(Trim(strFilterName)) > 0 Then
                       ' This delete runs before any item is read. A failure while reading or
                       ' inserting rolls the delete back.
                       DeleteSavedFilterRows(cnADODB, "tblSavedFilterConditions", strFilterName, ReportTypeValue, strReportID, strTableName)
                   End If
                   'UPGRADE_WARNING: Couldn't resolve default property of object rs. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   rs = CreateObject("ADODB.Recordset")
                   ' The empty 1=2 recordset gives the columns for AddNew, with a dynamic cursor
                   ' and optimistic locking, as in the array version.
                   rs.Open("Select * from [tblSavedFilterConditions] where 1=2", cnADODB, 2, 3)
                   If rs.State Then
                       ' Items are stored in list order with Sno starting at 1. An empty list box
                       ' adds nothing after the delete has already run.
                       For Ctr = 0 To objConditionsListBox.Items.Count - 1
                           strFieldValue = Compatibility.VB6.GetItemString(objConditionsListBox, Ctr)
                           Dim [Operator] As Short
                           [Operator] = 10
                           ' When ParseFilterCondition returns True, the value it places in
                           ' strConditionValueSelected is stored instead of the raw list text.
                           ' Otherwise the raw item text is kept.
                           If ParseFilterCondition(Compatibility.VB6.GetItemString(objConditionsListBox, Ctr), strConditionValueSelected, [Operator]) = True Then
                               strFieldValue = strConditionValueSelected
                           End If
                           rs.AddNew()
                           rs("Filter Name") = strFilterName
                           rs("Table Name") = strTableName
                           rs("Sno") = Ctr + 1
                           rs("Condition") = strFieldValue
                           If Len(Trim(strReportID)) > 0 Then
                               rs("Report ID") = strReportID
                           End If
                           rs("Report Type") = ReportTypeValue
                           rs.Update()
                       Next
                       rs.Close()
                   End If
                   cnADODB.CommitTrans()
                   blnInTrans = False
                   'UPGRADE_WARNING: Couldn't resolve default property of object cnADODB.Close. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   cnADODB.Close()
               End If
           Catch ex As Exception
               Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Description)
               If blnInTrans Then cnADODB.RollbackTrans()
               Throw
           Finally
               'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
               If Not rs Is Nothing Then
                   'UPGRADE_WARNING: Couldn't resolve default property of object rs.State. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   If rs.State Then rs.Close()
                   'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                   rs = Nothing
               End If
               'UPGRADE_NOTE: Object cnADODB may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
               If Not cnADODB Is Nothing Then
                   'UPGRADE_WARNING: Couldn't resolve default property of object cnADODB.State. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   If cnADODB.State Then cnADODB.Close()
                   'UPGRADE_NOTE: Object cnADODB may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                   cnADODB = Nothing
               End If
           End Try
       End Sub
	
	
	''' <summary>
	''' Adds one row to tblSavedFilters for the filter. No earlier row is removed here, so each
	''' call adds another row.
	''' </summary>
	Private Sub SaveFilterInDB(ByVal strDBName As String, ByVal strFilterName As String, ByVal strTableName As String, ByVal strVersion As String, Optional ByVal strReportID As String = "", Optional ByVal ReportTypeValue As ReportTypeEnum = ReportTypeEnum.ReportTypeWebSiteStandardReport, Optional ByVal FilterType As FilterTypeEnum = FilterTypeEnum.FilterTypeUserDefinedObjectReportFilter, Optional ByVal IsFilterObsolete As Boolean = False)
           Dim rs As Object
           Dim cnADODB As Object
           Try
               rs = Nothing
               cnADODB = CreateObject("ADODB.Connection")
               'UPGRADE_WARNING: Couldn't resolve default property of object cnADODB.Open. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
               cnADODB.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strDBName)
               If cnADODB.State Then
                   'UPGRADE_WARNING: Couldn't resolve default property of object rs. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   rs = CreateObject("ADODB.Recordset")
                   ' The empty 1=2 recordset is opened only so AddNew can write a single new
                   ' filter row.
                   rs.Open("Select * from tblSavedFilters Where 1=2", cnADODB, 2, 3)
                   If rs.State Then
                       rs.AddNew()
                       rs("Filter Name") = strFilterName
                       rs("Table Name") = strTableName
                       rs("Version") = strVersion
                       rs("Filter Type") = FilterType
                       rs("Obsolete") = IsFilterObsolete
                       rs("Report Type") = ReportTypeValue
                       If Len(Trim(strReportID)) > 0 Then
                           rs("Report ID") = strReportID
                       End If
                       rs.Update()
                       rs.Close()
                   End If
                   'UPGRADE_WARNING: Couldn't resolve default property of object cnADODB.Close. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   cnADODB.Close()
               End If
           Catch ex As Exception
               Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Description)
           Finally
               'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
               If Not rs Is Nothing Then
                   'UPGRADE_WARNING: Couldn't resolve default property of object rs.State. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   If rs.State Then rs.Close()
                   'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                   rs = Nothing
               End If
               'UPGRADE_NOTE: Object cnADODB may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
               If Not cnADODB Is Nothing Then
                   'UPGRADE_WARNING: Couldn't resolve default property of object cnADODB.State. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   If cnADODB.State Then cnADODB.Close()
                   'UPGRADE_NOTE: Object cnADODB may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                   cnADODB = Nothing
               End If
           End Try
       End Sub
	
	''' <summary>
	''' Saves the column list as one row. Earlier rows with the same filter name, report type,
	''' report ID and table name are replaced. strTableName is ByRef but is not changed here.
	''' </summary>
	Private Sub SaveFilterColumnsListEx(ByVal strDBName As String, ByVal strFilterName As String, ByRef strTableName As String, ByRef varFieldsList As Object, Optional ByVal strReportID As String = "", Optional ByVal ReportTypeValue As ReportTypeEnum = ReportTypeEnum.ReportTypeUnknown)
           '+++
           ' VISUAL BASIC VTUTOR WIZARD SUGGESTIONS
           ' A string or date or numeric constant is being used as an actual parameter.
           ' If the corresponding formal parameter is ByRef and the value is modified within
           ' the called procedure, a run-time error will result as strings and numerics are
           ' read only for ByRef actual parameters.
           ' If you encounter such runtime errors, define an appropriately typed variable,
           ' assign the constant to that variable and substitute the variable for the constant
           ' in the parameter list of the called procedure.
           '---
           Dim blnInTrans As Boolean
           Dim rs As Object
           Dim cnADODB As Object
           Try
               rs = Nothing
               cnADODB = CreateObject("ADODB.Connection")
               'UPGRADE_WARNING: Couldn't resolve default property of object cnADODB.Open. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
               cnADODB.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source = " & strDBName)
               If cnADODB.State Then
                   cnADODB.BeginTrans()
                   blnInTrans = True
                   If Len(Trim(strFilterName)) > 0 Then
                       ' ReportTypeValue defaults to ReportTypeUnknown here, unlike the other
                       ' save methods. The delete then removes only rows saved under whatever
                       ' report type the caller passes.
                       DeleteSavedFilterRows(cnADODB, "tblSavedFilterColumnsList", strFilterName, ReportTypeValue, strReportID, strTableName)
                   End If
                   'UPGRADE_WARNING: Couldn't resolve default property of object rs. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   rs = CreateObject("ADODB.Recordset")
                   ' The empty 1=2 recordset is opened only so AddNew can write the single
                   ' column-list row.
                   rs.Open("Select * from tblSavedFilterColumnsList Where 1=2", cnADODB, 2, 3)
                   If rs.State Then
                       rs.AddNew()
                       rs("Filter Name") = strFilterName
                       rs("Table Name") = strTableName
                       ' The whole varFieldsList goes into a single Field value, so each save
                       ' writes one row, not one row per column.
                       rs("Field") = varFieldsList
                       If Len(Trim(strReportID)) > 0 Then
                           rs("Report ID") = strReportID
                       End If
                       rs("Report Type") = ReportTypeValue
                       rs.Update()
                       rs.Close()
                   End If
                   cnADODB.CommitTrans()
                   blnInTrans = False
                   'UPGRADE_WARNING: Couldn't resolve default property of object cnADODB.Close. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   cnADODB.Close()
               End If
           Catch ex As Exception
               Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Description)
               If blnInTrans Then cnADODB.RollbackTrans()
               Throw
           Finally
               'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
               If Not rs Is Nothing Then
                   'UPGRADE_WARNING: Couldn't resolve default property of object rs.State. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   If rs.State Then rs.Close()
                   'UPGRADE_NOTE: Object rs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                   rs = Nothing
               End If
               'UPGRADE_NOTE: Object cnADODB may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
               If Not cnADODB Is Nothing Then
                   'UPGRADE_WARNING: Couldn't resolve default property of object cnADODB.State. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   If cnADODB.State Then cnADODB.Close()
                   'UPGRADE_NOTE: Object cnADODB may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
                   cnADODB = Nothing
               End If
           End Try
       End Sub

       ' Deletes the saved rows of one filter from the given table, passing all values as parameters.
       Private Sub DeleteSavedFilterRows(ByVal cnADODB As Object, ByVal strSQLTable As String, ByVal strFilterName As String, ByVal ReportTypeValue As ReportTypeEnum, ByVal strReportID As String, ByVal strTableName As String)
           Dim cmd As Object
           cmd = CreateObject("ADODB.Command")
           cmd.ActiveConnection = cnADODB
           ' A table name cannot be a parameter, so strSQLTable is joined into the text. It must
           ' be one of the fixed table names the callers pass. A row is removed only when all
           ' four columns match; a blank report ID also matches the NULL the save methods store.
           cmd.CommandText = "Delete * from [" & strSQLTable & "] where [Filter Name] = ? and [Report Type] = ? and " & IIf(Len(Trim(strReportID)) > 0, "[Report ID] = ?", "([Report ID] Is Null Or [Report ID] = ?)") & " and [Table Name] = ?"
           ' 202 is adVarWChar and 1 is adParamInput. The size is the length plus one, so an
           ' empty value still gets a nonzero size. Appending "" turns a Nothing string into an
           ' empty one before it is bound.
           cmd.Parameters.Append(cmd.CreateParameter("FilterName", 202, 1, Len(strFilterName) + 1, strFilterName & ""))
           ' 3 is adInteger, with its fixed size of 4 bytes. The enum is passed as its Integer
           ' value so it compares with the number stored in Report Type.
           cmd.Parameters.Append(cmd.CreateParameter("ReportType", 3, 1, 4, CInt(ReportTypeValue)))
           cmd.Parameters.Append(cmd.CreateParameter("ReportID", 202, 1, Len(strReportID) + 1, strReportID & ""))
           cmd.Parameters.Append(cmd.CreateParameter("TableName", 202, 1, Len(strTableName) + 1, strTableName & ""))
           ' 128 is adExecuteNoRecords, so no recordset is built for the delete.
           cmd.Execute(, , 128)
       End Sub
	
End Class
