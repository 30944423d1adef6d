' Lets the user pick and order the fields of an advanced filter in a checked list. On load,
' GetAllFieldList fills the list with every name in FieldsList, then LoadSelectedFieldsToList
' moves the previously stored selection to the top and checks it. OK checks that certain fields
' are still checked, writes the checked names in list order into gAdvFilterInfo.SelectedFieldsList
' through PrepareSelectedFieldsList, and refreshes the advanced filter's combo box. Cancel only
' refreshes the combo from the unchanged selection. Each refresh also rewrites
' StoredFieldNameForEdit, on this form in power export mode and otherwise on the active MDI child,
' and the next load reads the selection from there.
#Region "'Imports'"
Imports System.Windows.Forms
Imports Pelvera.Office.Application.Logging
#End Region 'Imports

''' <summary>
''' The Load event reads FieldsList, gAdvFilterInfo and, in power export mode,
''' StoredFieldNameForEdit straight away, so these must be set before the form is shown.
''' </summary>
Friend Class frmFieldListSelection
    Inherits System.Windows.Forms.Form
#Region "Data members"
    ''' <summary>
    ''' Load sets this to False and the first GetAllFieldList call sets it to True, so the list is
    ''' filled only once per load.
    ''' </summary>
    Dim blnFormActivated As Boolean
    Dim strDefaultField As String = ""
    Dim iDefaultFieldPosition As Short
    ''' <summary>
    ''' Filter state shared with the caller. OK replaces its SelectedFieldsList and sets IsDirty to
    ''' True, while Cancel sets IsDirty to False and leaves the list as it was.
    ''' </summary>
    Public gAdvFilterInfo As AdvancedFilterInfo
    ''' <summary>
    ''' Every field name the list can offer. In power export mode LoadAllFieldsToList removes the
    ''' brackets from the elements of this same array, so the caller's array changes too.
    ''' </summary>
    Public FieldsList As String()
    ''' <summary>
    ''' Holds the bracketed names of the last committed selection, such as "[Site Index]". In power
    ''' export mode LoadFieldstoComboBoxforAdvancedFilter writes it and LoadSelectedFieldsToList
    ''' reads it.
    ''' </summary>
    Public StoredFieldNameForEdit As Object()
#End Region 'Data members

#Region "Form controls & variables "

#Region "Code exception"
    '*****************************************************************
    'purpose    : This function is used to load the fields to the listbox in the Field selection form
    '*****************************************************************
    Private Sub LoadAllFieldsToList(ByRef objListBox As Object, ByRef varFields As String())

        ' Clears the list and adds each name with its square brackets removed, then selects the
        ' first entry if there is one. An exception is logged and swallowed, which can leave the
        ' list partly filled.
        Dim iCtr As Short
        Dim iFIelds As Integer
        Try
            objListBox.Items.Clear()
            ' Writes back into the array elements, so "[Server name]" becomes "Server name" in the
            ' caller's FieldsList itself.
            If MainForm.IsPowerExport Then
                iCtr = UBound(varFields)
                For iFIelds = 0 To iCtr
                    varFields(iFIelds) = Replace(varFields(iFIelds), "[", "")
                    varFields(iFIelds) = Replace(varFields(iFIelds), "]", "")
                Next
            End If
            ' iCtr is a Short, so an array with more than 32767 entries overflows. The error is
            ' logged and the list stays empty.
            ' The list shows the names without brackets, as the rest of this form reads them.
            For iCtr = LBound(varFields) To UBound(varFields)
                objListBox.Items.Add(Replace(Replace(varFields(iCtr), "[", ""), "]", ""))
            Next
            If objListBox.Items.Count > 0 Then
                objListBox.SelectedIndex = 0
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    '*****************************************************************
    'purpose    : This function is used to load the fields to the listbox in the Field selection form
    '*****************************************************************
    Private Sub LoadSelectedFieldsToList(ByRef objListBox As Object, ByRef varFields As Object)

        ' Moves the stored selection to the top of the already filled list and checks it, and
        ' keeps the other fields below, unchecked, in their current order. For example, a list A,
        ' B, C, D with stored [C], [A] ends as C and A checked, then B and D unchecked. Matching
        ' is case-insensitive against each list item wrapped in brackets. The varFields argument
        ' is replaced at once, so its incoming value is never used.
        Dim iCtr As Short
        Dim iList As Short
        Dim ActiveMDIForm As Object
        Dim iCntr As Short
        Dim iItemIndex As Short
        Dim varItemChecked As Object
        Dim Field As String
        Dim SelectedFieldArray() As String
      Dim objpowerExport As New frmPowerExport(False)
        Dim objDB As New Common.DataBase

        Try

            ActiveMDIForm = MainForm.ActiveMdiChild
            varItemChecked = vbNullString
            Field = vbNullString
            SelectedFieldArray = Nothing
            ' Outside power export mode the names are read late bound from the active MDI child.
            ' If there is no child or it lacks the property, the exception is logged and the list
            ' stays as loaded.
            If MainForm.IsPowerExport Then
                objDB.AddFieldNamewithSetBracesforObject(StoredFieldNameForEdit)
                varFields = StoredFieldNameForEdit

            Else
                varFields = ActiveMDIForm.StoredFieldNameForEdit
            End If
            ' A filter with no saved fields yet keeps every field in the list.
            If varFields Is Nothing Then varFields = New Object() {}

            ' This first pass only marks which list items belong to the stored selection, so the
            ' next step can tell them apart from the rest.
            If IsNothing(varFields) = False Then 'To  uncheck the previously selected field and after that checking the first field while loading.
                For iList = 0 To UBound(varFields)

                    For iCtr = 0 To objListBox.Items.Count - 1    'To select the Highlighted Item in the Fields list when retranslating the edit query from database.
                        If MainForm.IsPowerExport Then
                            If LCase(varFields(iList)) = LCase("[" & objListBox.Items.Item(iCtr).ToString() & "]") Then

                                objListBox.SetItemChecked(iCtr, True)
                            End If
                        Else
                            If LCase(varFields(iList)) = LCase("[" & objListBox.Items.Item(iCtr).ToString() & "]") Then

                                objListBox.SetItemChecked(iCtr, True)
                            End If
                        End If
                    Next
                Next
            End If
            ' Collects the unchecked items in list order. After the rebuild these are the fields
            ' that follow the selection.
            If Not (objListBox.Items.Count = 0) Then
                iItemIndex = 0
                ' Creates Count + 1 slots, so at least one trailing slot stays Nothing and is
                ' skipped when the items are added back. With an empty list this step is skipped
                ' and varItemChecked stays Nothing. The stored names are then added, but UBound
                ' raises at the loop over unchecked items, so those names are never checked.
                ReDim varItemChecked(objListBox.Items.count)

                For iCntr = 0 To objListBox.Items.Count - 1
                    If objListBox.GetItemChecked(iCntr) = False Then
                        varItemChecked(iItemIndex) = objListBox.Items.Item(iCntr).ToString()
                        iItemIndex += 1
                    End If
                Next
            End If
            ' Rebuilds the list with the stored names first, in stored order and without brackets,
            ' which restores the saved field order. A stored name that was not in the list is
            ' still added here.
            objListBox.Items.clear()
            For iCtr = 0 To UBound(varFields)

                ' Skips entries that are Nothing or empty, such as slots that stayed Nothing when
                ' the stored array was built.
                If Not varFields(iCtr) = Nothing Then
                    Field = varFields(iCtr)
                    Field = Replace(Field, "[", "")
                    Field = Replace(Field, "]", "")

                    objListBox.Items.add(Field)
                End If
            Next

            For iCtr = 0 To UBound(varItemChecked)

                If Not varItemChecked(iCtr) = Nothing Then
                    objListBox.items.Add(varItemChecked(iCtr))
                End If

            Next
            ' This second pass checks the stored names again, because Items.Clear dropped every
            ' check state.
            If varFields Is Nothing = False Then

                For iCtr = 0 To UBound(varFields)

                    For iList = 0 To objListBox.Items.Count - 1    'To select the Highlighted Item in the Fields list when retranslating the edit query from database.
                        If MainForm.IsPowerExport Then
                            If LCase(varFields(iCtr)) = LCase("[" & objListBox.Items.Item(iList).ToString() & "]") Then

                                objListBox.SetItemChecked(iList, True)
                            End If
                        Else
                            If LCase(varFields(iCtr)) = LCase("[" & objListBox.Items.Item(iList).ToString() & "]") Then

                                objListBox.SetItemChecked(iList, True)
                            End If
                        End If
                    Next
                Next
            End If
            ' Clears only the argument, which GetAllFieldList passes as a temporary.
            If IsNothing(varFields) = False Then
                varFields = Nothing
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
      objpowerExport = Nothing
      objDB = Nothing
        End Try

    End Sub
#End Region 'Code exception

    ''' <summary>
    ''' Refreshing the combo from the unchanged SelectedFieldsList also rewrites
    ''' StoredFieldNameForEdit from it. Checks changed in this session are therefore not kept for
    ''' the next opening.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click

        Try
            LoadFieldstoComboBoxforAdvancedFilter(gAdvFilterInfo.SelectedFieldsList, frmAdvancedFilter.cboSelectedFields)
            gAdvFilterInfo.IsDirty = False
            Me.Close()
        Catch expException As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, expException.Message)
        End Try

    End Sub

    Private Sub CmdClearAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClearAll.Click
        'Calls the SetSelected method to reset all the fields in "Select Fields" form
        Try
            SetSelected(lstFields, False)
        Catch expException As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, expException.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the choice, then commits the checked fields. A failed check shows a message and
    ''' returns, leaving the form open and gAdvFilterInfo untouched.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
        Dim ActiveMDIForm As Object
        ' Variables for setting selected fields list and selected field
        ' names in Advanced filter
        Dim strSelectedFieldNames As String = String.Empty
        Dim clsDataBase As New Common.DataBase
        Dim ItemIndex As Short

        Try
            ActiveMDIForm = MainForm.ActiveMdiChild


            If lstFields.CheckedItems.Count = 0 Then

                MsgBox("Select at least one field.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ARKIIS")
                Exit Sub
            Else
                ' These mandatory fields are checked in a fixed order, and the first one found
                ' unchecked stops the commit. Mid strips the outer brackets: "[Web Site Name]" has
                ' length 15, so taking 13 characters from position 2 gives "Web Site Name", the
                ' form the list shows. A field is enforced only when the list contains it.
                If IsItemPresentInList(lstFields, Mid("[Web Site Name]", 2, Len("[Web Site Name]") - 2), ItemIndex) Then


                    If ItemIndex >= 0 Then
                        If lstFields.GetItemChecked(ItemIndex) = False Then
                            MsgBox(Quotes(lstFields.Items(ItemIndex)) & " field is mandatory and cannot be removed.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ARKIIS")
                            Exit Sub
                        End If
                    End If
                End If


                If IsItemPresentInList(lstFields, Mid("[Server name]", 2, Len("[Server name]") - 2), ItemIndex) Then


                    If ItemIndex >= 0 Then
                        If lstFields.GetItemChecked(ItemIndex) = False Then
                            MsgBox(Quotes(lstFields.Items(ItemIndex)) & " field is mandatory and cannot be removed.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ARKIIS")
                            Exit Sub
                        End If
                    End If
                End If


                If IsItemPresentInList(lstFields, Mid("[Directory Name]", 2, Len("[Directory Name]") - 2), ItemIndex) Then


                    If ItemIndex >= 0 Then
                        If lstFields.GetItemChecked(ItemIndex) = False Then
                            MsgBox(Quotes(lstFields.Items(ItemIndex)) & " field is mandatory and cannot be removed.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ARKIIS")
                            Exit Sub
                        End If
                    End If
                End If

                If IsItemPresentInList(lstFields, Mid("[Site Index]", 2, Len("[Site Index]") - 2), ItemIndex) Then


                    If ItemIndex >= 0 Then
                        If lstFields.GetItemChecked(ItemIndex) = False Then
                            MsgBox(Quotes(lstFields.Items(ItemIndex)) & " field is mandatory and cannot be removed.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ARKIIS")
                            Exit Sub
                        End If
                    End If
                End If

                If IsItemPresentInList(lstFields, Mid("[Directory Path]", 2, Len("[Directory Path]") - 2), ItemIndex) Then


                    If ItemIndex >= 0 Then
                        If lstFields.GetItemChecked(ItemIndex) = False Then
                            MsgBox(Quotes(lstFields.Items(ItemIndex)) & " field is mandatory and cannot be removed.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ARKIIS")
                            Exit Sub
                        End If
                    End If
                End If

                ' The application pool and application names follow the same rule as the fields
                ' above.
                If IsItemPresentInList(lstFields, Mid("[Application Pool Name]", 2, Len("[Application Pool Name]") - 2), ItemIndex) Then
                    If ItemIndex >= 0 Then
                        If lstFields.GetItemChecked(ItemIndex) = False Then
                            MsgBox(Quotes(lstFields.Items(ItemIndex)) & " field is mandatory and cannot be removed.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ARKIIS")
                            Exit Sub
                        End If
                    End If
                End If

                If IsItemPresentInList(lstFields, Mid("[Application Name]", 2, Len("[Application Name]") - 2), ItemIndex) Then
                    If ItemIndex >= 0 Then
                        If lstFields.GetItemChecked(ItemIndex) = False Then
                            MsgBox(Quotes(lstFields.Items(ItemIndex)) & " field is mandatory and cannot be removed.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ARKIIS")
                            Exit Sub
                        End If
                    End If
                End If


            End If
            ' Setting the fields list to Advanced filter object(gAdvFilterInfo)
            PrepareSelectedFieldsList(lstFields, gAdvFilterInfo)


            ' Loading the updated fields list back to the Advanced filter field

            LoadFieldstoComboBoxforAdvancedFilter(gAdvFilterInfo.SelectedFieldsList, frmAdvancedFilter.cboSelectedFields)
            ' Set only after SelectedFieldsList has been replaced and the combo refreshed from it.
            gAdvFilterInfo.IsDirty = True
            Me.Close()
        Catch expException As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, expException.Message)
            clsDataBase = Nothing
            ActiveMDIForm = Nothing
        Finally
            clsDataBase = Nothing
            ActiveMDIForm = Nothing

        End Try

    End Sub


    '*****************************************************************
    'purpose : This function prepares the selected fields list 
    'Arguments : objListBox - ListBox objects
    '*****************************************************************
    Public Sub PrepareSelectedFieldsList(ByRef objListBox As Object, ByRef objFilterInfo As AdvancedFilterInfo)
        ' Builds the new SelectedFieldsList from the checked items in display order, so the up and
        ' down buttons decide the saved field order. Each name is wrapped in brackets, so "Site
        ' Index" becomes "[Site Index]". When the active MDI child is named frmBuiltinReportsData,
        ' ChangeFilterFieldName converts the bracketed name for that child's SelectedTab instead.
        Dim IsMDIFormArkOfficeDetailedDataTemplates As Object
        Dim strFieldNameToDisplay As String
        Dim iSelectedListCount As Short
        Dim iCtr As Short
      Dim clsDBConversion As Common.DataBase
      Dim sRelationToDisplay As String
      Dim stFieldsInfo As Object

        Try
            sRelationToDisplay = String.Empty
            strFieldNameToDisplay = String.Empty
            clsDBConversion = New Common.DataBase

            iSelectedListCount = 0
            ' Read late bound. Outside power export mode the active MDI child must exist and
            ' expose Name, and also SelectedTab when it is frmBuiltinReportsData.
            IsMDIFormArkOfficeDetailedDataTemplates = MainForm.ActiveMdiChild
            ' Makes one slot per checked item. With nothing checked the upper bound is -1, which
            ' gives an empty array.
            ReDim stFieldsInfo(objListBox.CheckedItems.Count - 1)

            For iCtr = 0 To objListBox.Items.Count - 1
                If objListBox.GetItemChecked(iCtr) Then
                    If MainForm.IsPowerExport Then
                        stFieldsInfo(iSelectedListCount) = "[" & objListBox.Items.Item(iCtr).ToString() & "]"
                        iSelectedListCount = iSelectedListCount + 1
                    Else
                        If IsMDIFormArkOfficeDetailedDataTemplates.Name = "frmBuiltinReportsData" Then
                            strFieldNameToDisplay = clsDBConversion.ChangeFilterFieldName(IsMDIFormArkOfficeDetailedDataTemplates.SelectedTab, "[" & objListBox.Items.Item(iCtr).ToString() & "]", sRelationToDisplay)
                            stFieldsInfo(iSelectedListCount) = strFieldNameToDisplay
                            iSelectedListCount = iSelectedListCount + 1
                        Else
                            stFieldsInfo(iSelectedListCount) = "[" & objListBox.Items.Item(iCtr).ToString() & "]"
                            iSelectedListCount = iSelectedListCount + 1
                        End If

                    End If

                End If
            Next
            ' The whole array on the shared filter info is replaced only here, so after an
            ' exception it keeps its previous value.
            objFilterInfo.SelectedFieldsList = stFieldsInfo
        Catch expException As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, expException.Message)
        End Try
    End Sub

    Private Sub CmdSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSelectAll.Click
        'Calls the SetSelected method to select all the fields in "Select Fields" form
        Try
            SetSelected(lstFields, True)
        Catch expException As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, expException.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Fills the form in an order that matters: all fields into lstFields, then the full field list
    ''' into the advanced filter's combo, then the stored selection moved to the top. The last step
    ''' rebuilds lstFields, so it must come after the first.
    ''' </summary>
    Private Function GetAllFieldList() As Boolean
        Dim ActiveMDIForm As Object

        Try
            If blnFormActivated Then Exit Function
            blnFormActivated = True

            lstFields.Items.Clear() 'emptying listbox control
            ActiveMDIForm = MainForm.ActiveMdiChild

            LoadAllFieldsToList(lstFields, FieldsList)
            LoadAllFieldsToList(frmAdvancedFilter.cboSelectedFields, gAdvFilterInfo.FieldsList)
            ' The parentheses pass a copy of the reference, so the ByRef parameter cannot replace
            ' gAdvFilterInfo.SelectedFieldsList.
            LoadSelectedFieldsToList(lstFields, (gAdvFilterInfo.SelectedFieldsList))

            ActiveMDIForm = Nothing
        Catch expException As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, expException.Message)
            ActiveMDIForm = Nothing
        End Try

    End Function

    ''' <summary>
    ''' This overload fills a ComboBox, adding each entry as given with its brackets kept, and
    ''' selects the first one. A Nothing list raises at LBound, and the error is logged.
    ''' </summary>
    Private Sub LoadAllFieldsToList(ByVal ComboBox As System.Windows.Forms.ComboBox, ByVal varlist As Object)
        Dim iCtr As Short

        Try
            ComboBox.Items.Clear()
            For iCtr = LBound(varlist) To UBound(varlist)
                ComboBox.Items.Add(varlist(iCtr))
            Next
            If ComboBox.Items.Count > 0 Then
                ComboBox.SelectedIndex = 0
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the once-only guard before GetAllFieldList, so each load of the form fills the list
    ''' again.
    ''' </summary>
    Private Sub frmFieldListSelection_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim iCounter As Integer
        Try
            blnFormActivated = False
            ' With this setting a single click toggles an item's check box instead of first only
            ' selecting the row.
            lstFields.CheckOnClick = True

            lstFields.Items.Clear()
            If lstFields.Items.Count <> 0 Then
                For iCounter = 0 To lstFields.Items.Count - 1
                    lstFields.Items.RemoveAt(iCounter)
                Next
            End If

            GetAllFieldList()
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the given selected fields in the combo box and stores their bracketed names for the
    ''' next opening of this form. The stored name runs from the first "[" to the first "]". For
    ''' "a.[Site Index]", InStr gives 3 and 14, the length is 14 - 2 = 12, and Mid returns "[Site
    ''' Index]".
    ''' </summary>
    Public Function LoadFieldstoComboBoxforAdvancedFilter(ByVal varFieldList As Object, ByVal objComboBox As System.Windows.Forms.ComboBox) As Boolean

        Dim ActiveMDIForm As Object
        Dim predefinedfilterName As Object = Nothing
        Dim Startpoint As Integer
        Dim FieldName As String
        Dim iCntrfieldlist As Integer
        Dim objpowerExport As New frmPowerExport(False)
        Dim tempselectedfield As String
        Dim i As Integer
        Try
            ActiveMDIForm = MainForm.ActiveMdiChild
            objComboBox.Items.Clear()
            ' The stored array has the same length as the input. A Nothing input raises here after
            ' the combo has been cleared, so the combo ends up empty.
            ReDim predefinedfilterName(UBound(varFieldList))

            For iCntrfieldlist = 0 To UBound(varFieldList)

                ' The combo shows the whole trimmed entry, which can be longer than the bracketed
                ' part stored below, and a Nothing entry shows as an empty item.
                objComboBox.Items.Add(Trim(varFieldList(iCntrfieldlist)))

                If varFieldList(iCntrfieldlist) Is Nothing = False Then

                    FieldName = Trim(varFieldList(iCntrfieldlist))
                    ' An entry without "[" makes the start position 0, so Mid raises. The error is
                    ' logged and the stored names stay unchanged, while the earlier entries are
                    ' already in the combo.
                    i = InStr(FieldName, "[")
                    Startpoint = InStr(FieldName, "]")
                    Startpoint = Startpoint - (i - 1)
                    tempselectedfield = Mid(FieldName, i, Startpoint)

                    predefinedfilterName(iCntrfieldlist) = tempselectedfield.ToString
                End If

            Next iCntrfieldlist
            ' This choice decides where LoadSelectedFieldsToList finds the names: this form's
            ' field in power export mode, and otherwise the active MDI child's late bound
            ' property.
            If MainForm.IsPowerExport Then
                objpowerExport.StoredFieldNameForEdit = predefinedfilterName
                StoredFieldNameForEdit = predefinedfilterName
            Else
                ActiveMDIForm.StoredFieldNameForEdit = predefinedfilterName
            End If
            objpowerExport = Nothing
            predefinedfilterName = Nothing
            varFieldList = Nothing
            ActiveMDIForm = Nothing


        Catch expException As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, expException.Message)
            objpowerExport = Nothing
            predefinedfilterName = Nothing
            varFieldList = Nothing
            ActiveMDIForm = Nothing
        End Try
    End Function

    Private Sub lstFields_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstFields.ItemCheck
        Try
            If e.NewValue = CheckState.Unchecked Then

            End If
        Catch expException As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, expException.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Needs a highlighted row. The new position only counts once OK runs
    ''' PrepareSelectedFieldsList, which reads the items in display order.
    ''' </summary>
    Private Sub cmdMoveFieldUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveFieldUp.Click
        Try
            If lstFields.Items.Count > 0 Then
                If lstFields.SelectedIndex <> -1 Then
                    MoveField(lstFields, MoveFieldEnum.MoveFieldUP, lstFields.SelectedIndex)
                End If
            End If
        Catch expException As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, expException.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same guard as moving up, so a click with no highlighted row does nothing.
    ''' </summary>
    Private Sub cmdMoveFieldDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveFieldDown.Click
        Try
            If lstFields.Items.Count > 0 Then
                If lstFields.SelectedIndex <> -1 Then

                    MoveField(lstFields, MoveFieldEnum.MoveFieldDown, lstFields.SelectedIndex)
                End If
            End If

        Catch expException As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmFieldListSelection", System.Reflection.MethodBase.GetCurrentMethod().Name, expException.Message)
        End Try
    End Sub

#End Region 'Form controls & variables

End Class
