Option Strict Off
Option Explicit On

Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging

Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Partial Public Class SavedFilter

#Region "Enums"
    ''' <summary>
    ''' Three date value formats with implicit values 0, 1 and 2; unlike the processing flags below
    ''' they count up one by one, so they name single choices and cannot be combined as bits.
    ''' </summary>
    Private Enum FilterConditionDateValueFormatEnum
        DateValueFormatDate
        DateValueFormatANSIString
        DateValueFormatSQL
    End Enum

    ''' <summary>
    ''' Selects the output shape of GetFilterConditions: the String format joins every saved
    ''' condition into one parenthesised text, and the Array format returns one element per saved
    ''' condition row.
    ''' </summary>
    Public Enum FilterConditionOutputFormatEnum
        FilterConditionOutputFormatString
        FilterConditionOutputFormatArray
    End Enum

    'Filter Condition Processing Flags
    Public Enum FilterConditionProcessingFlagsEnum
        'Dates to be converted to Date and Null value dates will be converted to Invalid Date.
        'This is the default value.
        FCP_FLAG_DATE_VALUE_FORMAT_DATE = 1
        'Dates will be converted to ANSI format string by including quotes in ANSI format.
        'For Ex: '#3/27/97#'.
        FCP_FLAG_DATE_VALUE_FORMAT_ANSI_STRING = 2
        'Dates to be returned in SQL compatible format. For Ex: '1997-03-27 00:00:00.000'.
        FCP_FLAG_DATE_VALUE_FORMAT_SQL_COMPATIBLE = 4
        'The Filter pattern operators are not converted to corresponding SQL Operators
        'if skip flag is used.
        'The operator will be returned as it is in the filter.
        FCP_FLAG_SKIP_PATTERN_OPERATOR_TRANSLATION = 8
        'The filter pattern operators will be treated as native SQL operators.
        FCP_FLAG_PATTERN_OPERATOR_FORMAT_SQL = 16
    End Enum

    ''' <summary>
    ''' Members take the implicit values 0 through 13 in the order listed.
    ''' </summary>
    Public Enum FilterPropertyEnum
        FilterPropertyReportDatabaseName
        FilterPropertyAppPath
        FilterPropertyReportTableName
        FilterPropertyFilterName
        FilterPropertyEditMode
        FilterPropertyReportID
        FilterPropertySQLWhereClause
        FilterPropertySavedFilterDatabaseName
        FilterPropertyFilterType
        FilterPropertyReportType
        FilterPropertyDefaultSQLQuery
        FilterPropertyReportTableNameChanged
        FilterPropertyCustomReportTempTableName
        FilterPropertyIsCustomReport
    End Enum

    ''' <summary>
    ''' FilterTypeUnknown is 0, and GetSavedFilterType sets it before the lookup, so a filter that
    ''' is not found leaves the caller holding 0; the other members count up from 1 to 7.
    ''' </summary>
    Public Enum FilterTypeEnum
        FilterTypeUnknown = 0
        FilterTypeAppDefinedObjectReportFilter
        FilterTypeUserDefinedObjectReportFilter
        FilterTypeAppDefinedCustomReportFilter
        FilterTypeUserDefinedCustomReportFilter
        FilterTypeUserDefinedObjectBasedForestReportFilter
        FilterTypeAppDefinedPermissionsReportFilter
        FilterTypeUserDefinedObjectBasedPermissionsReportFilter
    End Enum

    ''' <summary>
    ''' Chooses the column that narrows the saved-filter queries: TableName adds a [Table Name]
    ''' match, while ReportID adds a [Report ID] match and, in most of the queries here, also a
    ''' [Report Type] match.
    ''' </summary>
    Public Enum SavedFilterLookupField
        SavedFilterLookupFieldTableName
        SavedFilterLookupFieldReportID
    End Enum


    ''' <summary>
    ''' Members take the values 0, 1 and 2 in the order listed.
    ''' </summary>
    Public Enum SavedFilterModeEnum
        SavedFilterModeNone
        SavedFilterModeNew
        SavedFilterModeEdit
    End Enum


#End Region

    ''' <summary>
    ''' Builds one SQL predicate as text from a field, an operator word and a search value. The word
    ''' operators are turned into LIKE or NOT LIKE patterns. For the starts, ends and contains
    ''' families, a leading %, _ or [ in the value is bracketed so that LIKE reads it literally.
    ''' Example: field [Name], "contains" and value "_ab" give [Name] like Quotes("%[_]ab%"). Any
    ''' exception is logged and String.Empty is returned.
    ''' </summary>
    Public Function PrepareFilterCondition(ByVal strFieldName As String, ByVal strOperator As String, ByVal strSearchCondition As String) As String
        Dim strLeftPart As String
        Dim strTempOperator As String
        Try

            Dim strTemp As String
            ' The return starts as Nothing and is replaced at the end of the normal path.
            PrepareFilterCondition = Nothing
            If VB.Len(VB.Trim(strSearchCondition)) = 0 Then
                ' When there is no search criteria and the operator is not 'is empty' or 'is not empty'
            End If
            strTemp = strSearchCondition
            strTempOperator = strOperator
            Select Case strTempOperator

                ' User wildcards become SQL wildcards, so "A*?" turns into "A%_". The operator
                ' keeps its own text, and the output of Quotes is appended directly after it.
                Case "like", "not like"
                    strLeftPart = VB.Replace(strSearchCondition, "*", "%")
                    strLeftPart = VB.Replace(strLeftPart, "?", "_")
                    strTemp = strFieldName & VB.Space(1) & strOperator & Quotes(strLeftPart)

                ' Only the first non-blank character is checked. Replace with a count of 1 changes
                ' just the first occurrence, which is that character, because leading blanks are
                ' not one of the matched symbols. Later %, _ or [ in the value stay active as
                ' wildcards, so "%50" becomes "[%]50%" but "5%0" stays "5%0%".
                Case "starts with"
                    strLeftPart = VB.Left(VB.Trim(strSearchCondition), 1)
                    If strLeftPart = "%" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "%", "[%]", , 1, CompareMethod.Text)
                    ElseIf strLeftPart = "_" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "_", "[_]", , 1, CompareMethod.Text)
                    ElseIf strLeftPart = "[" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "[", "[[]", , 1, CompareMethod.Text)
                    End If
                    ' The trailing % makes the match a prefix test.
                    strLeftPart = strSearchCondition & "%"
                    strTemp = strFieldName & " like " & Quotes(strLeftPart)

                ' Uses the same first-character escaping as "starts with", negated with not like.
                Case "does not start with"
                    strLeftPart = VB.Left(VB.Trim(strSearchCondition), 1)
                    If strLeftPart = "%" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "%", "[%]", , 1, CompareMethod.Text)
                    ElseIf strLeftPart = "_" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "_", "[_]", , 1, CompareMethod.Text)
                    ElseIf strLeftPart = "[" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "[", "[[]", , 1, CompareMethod.Text)
                    End If
                    strLeftPart = strSearchCondition & "%"
                    strTemp = strFieldName & " not like " & Quotes(strLeftPart)

                ' Here the % goes in front of the value, so the value must match the end of the
                ' field.
                Case "ends with"
                    strLeftPart = VB.Left(VB.Trim(strSearchCondition), 1)
                    If strLeftPart = "%" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "%", "[%]", , 1, CompareMethod.Text)
                    ElseIf strLeftPart = "_" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "_", "[_]", , 1, CompareMethod.Text)
                    ElseIf strLeftPart = "[" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "[", "[[]", , 1, CompareMethod.Text)
                    End If
                    strTemp = strFieldName & " like " & Quotes("%" & strSearchCondition)
                Case "does not end with"
                    strLeftPart = VB.Left(VB.Trim(strSearchCondition), 1)
                    If strLeftPart = "%" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "%", "[%]", , 1, CompareMethod.Text)
                    ElseIf strLeftPart = "_" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "_", "[_]", , 1, CompareMethod.Text)
                    ElseIf strLeftPart = "[" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "[", "[[]", , 1, CompareMethod.Text)
                    End If
                    strTemp = strFieldName & " not like " & Quotes("%" & strSearchCondition)

                ' A % on both sides lets the value match anywhere in the field.
                Case "contains"
                    strLeftPart = VB.Left(VB.Trim(strSearchCondition), 1)
                    If strLeftPart = "%" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "%", "[%]", , 1, CompareMethod.Text)
                    ElseIf strLeftPart = "_" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "_", "[_]", , 1, CompareMethod.Text)
                    ElseIf strLeftPart = "[" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "[", "[[]", , 1, CompareMethod.Text)
                    End If
                    strTemp = strFieldName & " like " & Quotes("%" & strSearchCondition & "%")
                Case "does not contain"
                    strLeftPart = VB.Left(VB.Trim(strSearchCondition), 1)
                    If strLeftPart = "%" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "%", "[%]", , 1, CompareMethod.Text)
                    ElseIf strLeftPart = "_" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "_", "[_]", , 1, CompareMethod.Text)
                    ElseIf strLeftPart = "[" Then
                        strSearchCondition = VB.Replace(strSearchCondition, "[", "[[]", , 1, CompareMethod.Text)
                    End If
                    strTemp = strFieldName & " not like " & Quotes("%" & strSearchCondition & "%")
                ' Any other operator, such as "=" or ">", is placed after one space and followed
                ' by the quoted value with no pattern translation.
                Case Else
                    strTemp = strFieldName & VB.Space(1) & strOperator & Quotes(strSearchCondition)
            End Select


            PrepareFilterCondition = strTemp

            Exit Function
        Catch ex As Exception
            ' Inside this Catch, Err.Description holds the message of the caught exception; the
            ' entry is logged under "SavedFilters" with the current method's name.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
            PrepareFilterCondition = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' This numeric counterpart of PrepareFilterCondition does not escape leading characters. Its
    ''' default branch re-renders the value as an invariant-culture Double instead of quoting it,
    ''' and a parse failure ends in the Catch, which returns String.Empty.
    ''' </summary>
    Public Function PrepareFilterConditionforNumeric(ByVal strFieldName As String, ByVal strOperator As String, ByVal strSearchCondition As String) As String
        Dim strRightPart As String
        Try

            Dim strTemp As String
            PrepareFilterConditionforNumeric = Nothing
            ' Whitespace-only input is reduced to String.Empty. The pattern branches then still
            ' build a condition, such as like Quotes("%%") for "contains", while the default
            ' branch fails to parse.
            If VB.Len(VB.Trim(strSearchCondition)) = 0 Then
                ' When there is no search criteria and the operator is not 'is empty' or 'is not empty'
                strSearchCondition = String.Empty
            End If
            strTemp = strSearchCondition

            Select Case strOperator

                ' As in the text version, * and ? become % and _.
                Case "like", "not like"
                    strRightPart = VB.Replace(strSearchCondition, "*", "%")
                    strRightPart = VB.Replace(strRightPart, "?", "_")
                    strTemp = strFieldName & VB.Space(1) & strOperator & Quotes(strRightPart)

                Case "starts with"
                    strRightPart = strSearchCondition & "%"
                    strTemp = strFieldName & " like " & Quotes(strRightPart)

                Case "does not start with"
                    strRightPart = strSearchCondition & "%"
                    strTemp = strFieldName & " not like " & Quotes(strRightPart)

                Case "ends with"
                    strTemp = strFieldName & " like " & Quotes("%" & strSearchCondition)

                Case "does not end with"
                    strTemp = strFieldName & " not like " & Quotes("%" & strSearchCondition)

                Case "contains"
                    strTemp = strFieldName & " like " & Quotes("%" & strSearchCondition & "%")

                Case "does not contain"
                    strTemp = strFieldName & " not like " & Quotes("%" & strSearchCondition & "%")

                ' Float style with InvariantCulture accepts a dot decimal and an exponent but no
                ' thousands separators. For example, ">" with "1e3" gives "[Amount] >1000", and
                ' "007.50" is rewritten as "7.5", while "1,5" throws.
                Case Else
                    ' The value is written as a number, so text that is none gives String.Empty.
                    strTemp = strFieldName & VB.Space(1) & strOperator & Double.Parse(strSearchCondition, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
            End Select

            PrepareFilterConditionforNumeric = strTemp

            Exit Function
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
            PrepareFilterConditionforNumeric = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Resets the report type setting to unknown; it is called from New, and any failure is only
    ''' logged.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Try
            'Set default value to variable mReportTypeSetting:
            mReportTypeSetting = mVariables.ReportTypeEnum.ReportTypeUnknown

            Exit Sub
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SavedFilters", System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the custom-report flag before Class_Initialize_Renamed runs. Until the flag is set,
    ''' LoadFieldsToCombo reads from mstrReportTableName rather than the custom report table.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        msblnIscustomReport = False
        Class_Initialize_Renamed()
    End Sub
End Class
