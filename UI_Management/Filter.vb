' Provides a dialog in which the user builds a filter as a list of text conditions of the form
' [Field] operator 'value', where later entries carry an AND or OR prefix and any entry may gain
' parentheses. The button handlers edit FilterQueryListBox and switch the related buttons on and
' off, while the AddFilterButton caption records whether a first condition exists yet. OK runs
' GetValidUserData before setting the applied flag and closing, and callers then read
' blnFilterApplied and blnClearFilterApplied. ParseFilterQueryToActiveForm turns each entry into a
' LIKE-based expression through MakeExecutableFilterQuery, and LoadFilterCondition parses such an
' expression back into list entries.
Imports Pelvera.Office.Application.Logging
''' <summary>
''' Implementing TrackFilterClass lets other code read the two flags and call FilterStart without
''' depending on this form type.
''' </summary>
Public Class Filter
    Implements ARK_Data_Management.TrackFilterClass

    ''' <summary>
    ''' Boolean variable - to check if the filter is applied.
    ''' </summary>
    ''' <remarks></remarks>
    Private _blnFilterApplied As Boolean = False

    ''' <summary>
    ''' Boolean variable - to check if the filter is cleared.
    ''' </summary>
    ''' <remarks></remarks>
    Private _blnClearFilterApplied As Boolean = False

    ''' <summary>
    ''' This function is called when the cancel button is clicked.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        ' Cancel always reports no filter, even when an earlier Return key press, or a caller
        ' using the property setter, had set the flag to True.
        _blnFilterApplied = False
        Me.Close()
    End Sub


    ''' <summary>
    ''' This function is used to populate the operators when the seleted field 
    ''' is changed.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldComboBox.SelectedIndexChanged

        ' Runs whenever the field changes. The operator list is emptied first, so the Contains
        ' guards below always pass and every field offers the same seven text operators in the
        ' same order.
        Try
            'This to clear the operator and increse its performance.
            OperatorComboBox.Items.Clear()
            If Not OperatorComboBox.Items.Contains("=") Then
                OperatorComboBox.Items.Add("=")
            End If
            If Not OperatorComboBox.Items.Contains("<>") Then
                OperatorComboBox.Items.Add("<>")
            End If
            If Not OperatorComboBox.Items.Contains("starts with") Then
                OperatorComboBox.Items.Add("starts with")
            End If
            If Not OperatorComboBox.Items.Contains("does not start with") Then
                OperatorComboBox.Items.Add("does not start with")
            End If
            If Not OperatorComboBox.Items.Contains("ends with") Then
                OperatorComboBox.Items.Add("ends with")
            End If
            If Not OperatorComboBox.Items.Contains("does not end with") Then
                OperatorComboBox.Items.Add("does not end with")
            End If
            If Not OperatorComboBox.Items.Contains("contains") Then
                OperatorComboBox.Items.Add("contains")
            End If

            ' Index 0 is '=', so each change of field resets the operator to equality.
            OperatorComboBox.SelectedIndex = 0
            ' Emptying the value box keeps a value typed for the previous field from being added
            ' against the new one.
            ConditonTextBox.Clear()
        Catch ex As Exception
            ' The error is logged with a fixed prefix, the form's type name, this method's name,
            ' Err.Number and the message, and it is not rethrown, so the handler returns normally;
            ' the same pattern ends every handler below.
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
            System.Reflection.MethodBase.GetCurrentMethod().Name, _
            Err.Number, ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' This function is used to populate the initial value
    ''' for relational operators before you launch the filter form.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Filter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Unlike the field-change handler, this does not clear the combo first, so the Contains
        ' guards keep items that are already present from appearing twice, and only missing
        ' operators are appended.
        Try
            If Not OperatorComboBox.Items.Contains("=") Then
                OperatorComboBox.Items.Add("=")
            End If
            If Not OperatorComboBox.Items.Contains("<>") Then
                OperatorComboBox.Items.Add("<>")
            End If
            If Not OperatorComboBox.Items.Contains("starts with") Then
                OperatorComboBox.Items.Add("starts with")
            End If
            If Not OperatorComboBox.Items.Contains("does not start with") Then
                OperatorComboBox.Items.Add("does not start with")
            End If
            If Not OperatorComboBox.Items.Contains("ends with") Then
                OperatorComboBox.Items.Add("ends with")
            End If
            If Not OperatorComboBox.Items.Contains("does not end with") Then
                OperatorComboBox.Items.Add("does not end with")
            End If
            If Not OperatorComboBox.Items.Contains("contains") Then
                OperatorComboBox.Items.Add("contains")
            End If

            ' Index 0 is whichever item comes first, which is '=' unless the combo already held
            ' other items before loading.
            OperatorComboBox.SelectedIndex = 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
            System.Reflection.MethodBase.GetCurrentMethod().Name, _
            Err.Number, ex.Message)
        End Try
    End Sub
   
    ''' <summary>
    ''' This function is used to close the form after clicking on the
    ''' ok button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        'To close the screen
        If GetValidUserData() = True Then
            ' Set only when validation passes. On failure GetValidUserData has already shown its
            ' message and the form stays open. An empty list also counts as valid, so OK with no
            ' conditions still reports a filter as applied.
            _blnFilterApplied = True
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Property to return the filter applied status.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property blnFilterApplied() As Boolean Implements ARK_Data_Management.TrackFilterClass.blnFilterApplied
        Get
            Return _blnFilterApplied

        End Get
        Set(ByVal value As Boolean)
            ' Callers can reset the flag through this setter before showing the form again; inside
            ' this class it is set True by OK or Return and False by Cancel.
            _blnFilterApplied = value
        End Set
    End Property

    ''' <summary>
    ''' Property to return the clear filter applied status
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property blnClearFilterApplied() As Boolean Implements ARK_Data_Management.TrackFilterClass.blnClearFilterApplied
        Get
            ' Becomes True only when the Clear Filter button is clicked, and nothing in this class
            ' sets it back to False, so a caller that reuses the form has to reset it through the
            ' setter.
            Return _blnClearFilterApplied
        End Get
        Set(ByVal value As Boolean)
            _blnClearFilterApplied = value
        End Set
    End Property
    ''' <summary>
    ''' Excecutes the filter query string.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ExcecuteFilterQuery()

        Dim AriForms As New AnalyzerWindowfrm(Nothing)
        Dim filterquery As String = String.Empty

        Try
            ' The active MDI child of this form is read. If that child is of another form type the
            ' cast throws and the exception is logged; if there is no child, no query is built.
            AriForms = CType(Me.ActiveMdiChild, AnalyzerWindowfrm)

            If Not AriForms Is Nothing Then
                ' Builds the combined expression from the current list entries.
                filterquery = ParseFilterQueryToActiveForm()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
               "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, _
               Err.Number, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the filter condition to the filter screen. This is used to re-load the filter criteria,
    ''' when the duplicate report is created.
    ''' </summary>
    ''' <param name="filterCondition"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadFilterCondition(ByVal filterCondition As String) As Boolean

        ' Rebuilds list entries from an expression shaped like the output of
        ' ParseFilterQueryToActiveForm. Tokens are read one by one into relationfilter, LIKE is
        ' renamed back to the dialog's operator according to where '%' sits in the value, and an
        ' entry is flushed to the list at each AND or OR token and at the last token.
        Dim Loadfilter As Boolean = False
        Dim filterrowArray As String() = Nothing
        ' The result stays False unless the whole loop and the button updates finish without an
        ' exception.
        LoadFilterCondition = False
        Try
            Dim arrFiltercondition As String() = Nothing

            Dim objRowValues As Object = Nothing
            Dim operatorlist As New List(Of String)
            Dim relationfilter As String = Nothing

            ' Splitting on a single space keeps an empty element for every extra space; for
            ' example, two leading spaces before [A] = 'x' yield two empty elements, then [A], =
            ' and 'x'.
            arrFiltercondition = Split(filterCondition, " ")

            ' Trace for three spaces followed by [Name]  LIKE  'ab%'. Empty tokens are skipped,
            ' and [Name] and LIKE build ' [Name] LIKE'. The token 'ab%' has a letter at index 1
            ' and % just before the closing quote, so LIKE becomes starts with. The final flush
            ' strips % and adds [Name] starts with 'ab'.
            For Each equalationSymbol As String In arrFiltercondition
                equalationSymbol = Trim(equalationSymbol)

                ' AND and OR get a trailing space, and = and <> get a space on each side, so that
                ' the keyword test below can recognise the logical words and the rebuilt entry
                ' reads like one added by hand.
                If equalationSymbol = "OR" Then
                    equalationSymbol = "OR "
                ElseIf equalationSymbol = "AND" Then
                    equalationSymbol = "AND "
                ElseIf equalationSymbol = "=" Then
                    equalationSymbol = " = "
                ElseIf equalationSymbol = "<>" Then
                    equalationSymbol = " <> "
                Else
                    equalationSymbol = equalationSymbol
                End If

                ' Any token that is not a logical keyword extends the current entry; AND and OR go
                ' to the Else branch, which ends the previous entry.
                If Not equalationSymbol = "OR " AndAlso Not equalationSymbol = "AND " Then

                    ' The tests read index 1 and the index before last because the value token is
                    ' quoted: in 'ab%' index 1 is a and the % sits just before the closing quote.
                    ' % on both sides gives contains, % only at the end gives starts with, and %
                    ' only at the start gives ends with; a NOT already in the entry selects the
                    ' does not forms.
                    If equalationSymbol.Contains("%") Then
                        ' Contains is tested first. Once LIKE has been replaced, the later starts
                        ' with and ends with tests no longer find LIKE and leave the text alone.
                        If Not equalationSymbol(1) <> "%" Then
                            If equalationSymbol(equalationSymbol.Length - 2) = "%" And relationfilter.Contains("LIKE") Then
                                relationfilter = relationfilter.Replace("LIKE", "contains")
                            End If
                        End If
                        If equalationSymbol(equalationSymbol.Length - 2) = "%" Then
                            ' A five-character token, such as one character between two %, also
                            ' passes this test, but in that case the contains rule above has
                            ' already taken LIKE out.
                            If equalationSymbol(1) <> "%" Or equalationSymbol.Length = 5 Then
                                If relationfilter.Contains("LIKE") And Not relationfilter.Contains("NOT") Then
                                    relationfilter = relationfilter.Replace("LIKE", "starts with")
                                End If
                            End If
                        End If

                        If equalationSymbol(equalationSymbol.Length - 2) = "%" Then
                            If equalationSymbol(1) <> "%" Or equalationSymbol.Length = 5 Then
                                If relationfilter.Contains("LIKE") And relationfilter.Contains("NOT") Then
                                    ' NOT LIKE is replaced as a whole, with a leading space, so
                                    ' the word NOT does not remain in front of the new operator.
                                    relationfilter = relationfilter.Replace("NOT LIKE", Space(1) & "does not start with")
                                End If
                            End If
                        End If

                        If equalationSymbol(1) = "%" Then
                            If equalationSymbol(equalationSymbol.Length - 2) <> "%" And relationfilter.Contains("LIKE") And Not relationfilter.Contains("NOT") Then
                                relationfilter = relationfilter.Replace("LIKE", "ends with")
                            End If
                        End If

                        If equalationSymbol(1) = "%" Then
                            If equalationSymbol(equalationSymbol.Length - 2) <> "%" And relationfilter.Contains("NOT") And relationfilter.Contains("LIKE") Then
                                relationfilter = relationfilter.Replace("NOT LIKE", Space(1) & "does not end with")
                            End If
                        End If
                    End If

                    ' Empty tokens from runs of spaces are not appended, so kept tokens are joined
                    ' by one space each; while relationfilter is Nothing, the concatenation treats
                    ' it as empty.
                    If equalationSymbol <> "" Then
                        relationfilter = relationfilter & " " & equalationSymbol

                    End If

                    ' A token equal to the last element ends the final entry. Any earlier token
                    ' with the same text also triggers this flush, and so does every empty token
                    ' when the input ends in a space. An empty input arrives here with
                    ' relationfilter still Nothing, so reading its length throws and the function
                    ' returns False.
                    If Trim(equalationSymbol) = arrFiltercondition(arrFiltercondition.Length - 1) Then
                        Dim expectedvalue As String = String.Empty
                        Dim values As String = String.Empty
                        ' Finds the first single quote, treats everything from there to the end as
                        ' the value, and reverses the bracket escapes in it through
                        ' Undoreplacespecilacharacter.
                        For i As Integer = 0 To relationfilter.Length - 1
                            expectedvalue = relationfilter(i)
                            If expectedvalue = "'" Then
                                values = relationfilter.Substring(i, relationfilter.Length - i)
                                Dim ss As String = values
                                values = Undoreplacespecilacharacter(values)
                                ' Replace swaps every occurrence of the quoted text in the entry,
                                ' not only the one at the found position.
                                relationfilter = relationfilter.Replace(ss, values)
                                Exit For
                            End If

                        Next


                        ' The % wildcards added by MakeExecutableFilterQuery are dropped because
                        ' the dialog's operators express them in words; the value keeps its
                        ' quotes.
                        If relationfilter.Contains("%") Then
                            relationfilter = relationfilter.Replace("%", "")
                        End If
                        Me.FilterQueryListBox.Items.Add(Trim(relationfilter))
                        ' Resetting lets the following tokens start a fresh entry.
                        relationfilter = Nothing
                    End If

                Else
                    ' An AND or OR token closes the entry built so far. Entries flushed here have
                    ' % removed but do not go through the unescaping applied to the last entry.
                    If Not relationfilter Is Nothing Then
                        If relationfilter.Contains("%") Then
                            relationfilter = relationfilter.Replace("%", "")
                        End If
                        Me.FilterQueryListBox.Items.Add(Trim(relationfilter))
                    End If
                    relationfilter = Nothing
                    ' Concatenating onto Nothing yields just the keyword, for example 'OR ', so
                    ' the next entry starts with its logical prefix, as entries added by hand do.
                    relationfilter = relationfilter & equalationSymbol

                End If
            Next

            ' The buttons are enabled as though the conditions had been added by hand.
            Me.CloseBracketsButton.Enabled = True
            Me.OpenBracketsButton.Enabled = True
            Me.ORFilterButton.Enabled = True
            Me.ClearButton.Enabled = True
            Me.ClearFilterButton.Enabled = True
            Me.DeleteButton.Enabled = True
            ' The caption is the state that AddFilterButton_Click reads. This form without the
            ' ampersand is one of the two it accepts, so the next added condition gets an AND
            ' prefix.
            Me.AddFilterButton.Text = "'AND' to Filter"
            LoadFilterCondition = True

        Catch ex As Exception
            ' After an exception the list keeps whatever entries were flushed before it, and the
            ' buttons keep their previous state.
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                      "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                      System.Reflection.MethodBase.GetCurrentMethod().Name, _
                      Err.Number, ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Makes an executable filter query from the string given.
    ''' </summary>
    ''' <param name="strFilterValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MakeExecutableFilterQuery(ByVal strFilterValue As String) As String

        ' String which is reconstructed with the SQL equivalent
        Dim strResult As String = String.Empty
        ' Turns one list entry into its executable text. It splits off an AND or OR prefix, takes
        ' the bracketed field and finds the operator; for the four word operators and contains, it
        ' rebuilds the value as a LIKE pattern with % wildcards and bracket escapes. For example,
        ' AND [City] starts with 'ab' becomes ' AND [City]  LIKE  'ab%''.
        Dim intPosition As Integer
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim strRestOfString As String = String.Empty
        Dim strLogicalOperator As String
        Dim strRelationalOperator As String = String.Empty
        Dim strFieldPart As String = String.Empty
        Dim strValuePart As String = String.Empty
        Dim strOldValuePart As String = String.Empty

        Try

            ' Determine where the field is.
            'Once found, get what is left of the string.
            intEnd = InStr(strFilterValue, "AND ")
            ' InStr is 1-based and returns 0 when the text is absent. AND is searched before OR
            ' and the first occurrence anywhere wins, so a field name or value containing 'AND '
            ' or 'OR ' is split at that point.
            If intEnd <> 0 Then
                strLogicalOperator = "AND "
            Else
                intEnd = InStr(strFilterValue, "OR ")
                If intEnd <> 0 Then
                    strLogicalOperator = "OR "
                Else
                    strLogicalOperator = ""
                End If
            End If

            If (intEnd = 0) Then
                strRestOfString = strFilterValue
            Else
                ' For AND [City] starts with 'ab', intEnd is 1 and Len("AND ") is 4, so the
                ' remainder starts at position 5 with [City].
                strRestOfString = Mid$(strFilterValue, intEnd + Len(strLogicalOperator))
            End If

            ' Determine where the field is.
            'Once found, get what is left of the string.
            intStart = InStr(strRestOfString, "[")
            ' The third argument of Mid$ is a length, and intEnd serves as that length. When [ is
            ' at position 1 this yields exactly [City]; when [ comes later, as after the second
            ' space of an OR prefix or after an opening parenthesis, the field text also takes
            ' that many characters after ].
            intEnd = InStr(strRestOfString, "]")


            ' Get the inner field portion.
            strFieldPart = Mid$(strRestOfString, intStart, intEnd)
            strOldValuePart = strFieldPart
            strOldValuePart = Replace(strFieldPart, "[", "")
            strOldValuePart = Replace(strOldValuePart, "]", "")

            ' Get what is left
            strValuePart = Mid$(strRestOfString, intEnd + 1)

            ' Operators are tried in array order rather than by position in the text, and the
            ' first one found wins, so [A] contains 'x = y' matches ' = ' and is returned
            ' unchanged. The surrounding spaces stop ' > ' from matching inside ' >= '.
            Dim arrOperators() As String = { _
             " > ", _
             " >= ", _
             " < ", _
             " <= ", _
             " = ", _
             " <> ", _
             " starts with ", _
             " ends with ", _
             " does not start with ", _
             " does not end with ", _
             " contains "}

            ' Figure out the relational operator.
            For intPosition = LBound(arrOperators) To UBound(arrOperators)
                strRelationalOperator = arrOperators(intPosition)
                intStart = InStr(strValuePart, strRelationalOperator)
                If intStart <> 0 Then
                    Exit For
                End If
            Next

            ' If no operator was found, strRelationalOperator is left at the last array element, '
            ' contains ', so the Select Case below treats the whole remainder as a contains value.
            If intStart = 0 Then
                strRestOfString = Mid(strValuePart, 1)
            Else
                ' Skipping Len(operator) characters leaves just the quoted value. ' starts with '
                ' is 13 characters long, so ' starts with 'ab'' leaves 'ab'.
                strRestOfString = Mid$(strValuePart, intStart + Len(strRelationalOperator))
            End If

            ' Load the temporary strResult
            strValuePart = strRestOfString

            Dim CompareString As String = ""
            Select Case strRelationalOperator
                Case " starts with "
                    strRelationalOperator = " LIKE "
                    ' Mid$ from position 2 with length Len-2 strips the first and last characters,
                    ' normally the quotes added by AddFilterQueryToListBox. A value shorter than
                    ' two characters makes the length negative, Mid$ throws, and the entry yields
                    ' an empty string.
                    CompareString = Mid$(strValuePart, 2, Len(strValuePart) - 2)
                    Dim linearString As String = String.Empty
                    ' Each character goes through replacespecialacharacter so that [, ] and % are
                    ' bracketed and match literally inside the LIKE pattern; for example, a%b
                    ' becomes a[%]b.
                    For loopindex As Integer = 0 To CompareString.Length - 1
                        Dim valuecharector As Char = Nothing
                        valuecharector = CompareString(loopindex)
                        linearString = linearString + replacespecialacharacter(valuecharector)
                        valuecharector = Nothing

                    Next
                    CompareString = linearString
                    ' Single quotes left in the value are removed rather than escaped, so O'Neil
                    ' is searched as ONeil, and the pattern's own quotes remain the only ones in
                    ' it.
                    If CompareString.Contains("'") Then
                        CompareString = CompareString.Replace("'", "")
                    End If

                    ' starts with puts the wildcard only at the end, giving 'ab%'.
                    strValuePart = "'" & CompareString & "%'"
                    strResult = " " & strLogicalOperator & strFieldPart & " " & strRelationalOperator & " " & strValuePart

                Case " ends with "
                    ' ends with puts the wildcard at the front. This operator text has no leading
                    ' space, unlike the starts with case, which changes only the spacing of the
                    ' result.
                    strRelationalOperator = "LIKE "
                    CompareString = Mid$(strValuePart, 2, Len(strValuePart) - 2)
                    Dim linearString As String = String.Empty
                    For loopindex As Integer = 0 To CompareString.Length - 1
                        Dim valuecharector As Char = Nothing
                        valuecharector = CompareString(loopindex)
                        linearString = linearString + replacespecialacharacter(valuecharector)
                        valuecharector = Nothing

                    Next

                    CompareString = linearString
                    If CompareString.Contains("'") Then
                        CompareString = CompareString.Replace("'", "")
                    End If
                    strValuePart = "'%" & CompareString & "'"
                    strResult = " " & strLogicalOperator & strFieldPart & " " & strRelationalOperator & " " & strValuePart

                Case " does not start with "
                    ' does not start with produces the same pattern as starts with, but under NOT
                    ' LIKE; LoadFilterCondition tells the two apart by the NOT.
                    strRelationalOperator = "NOT LIKE "
                    CompareString = Mid$(strValuePart, 2, Len(strValuePart) - 2)
                    Dim linearString As String = String.Empty
                    For loopindex As Integer = 0 To CompareString.Length - 1
                        Dim valuecharector As Char = Nothing
                        valuecharector = CompareString(loopindex)
                        linearString = linearString + replacespecialacharacter(valuecharector)
                        valuecharector = Nothing

                    Next
                    CompareString = linearString
                    If CompareString.Contains("'") Then
                        CompareString = CompareString.Replace("'", "")
                    End If
                    strValuePart = "'" & CompareString & "%'"
                    strResult = " " & strLogicalOperator & strFieldPart & " " & strRelationalOperator & " " & strValuePart

                Case " does not end with "
                    ' does not end with produces the ends with pattern under NOT LIKE.
                    strRelationalOperator = "NOT LIKE "
                    CompareString = Mid$(strValuePart, 2, Len(strValuePart) - 2)
                    Dim linearString As String = String.Empty
                    For loopindex As Integer = 0 To CompareString.Length - 1
                        Dim valuecharector As Char = Nothing
                        valuecharector = CompareString(loopindex)
                        linearString = linearString + replacespecialacharacter(valuecharector)
                        valuecharector = Nothing

                    Next
                    CompareString = linearString
                    If CompareString.Contains("'") Then
                        CompareString = CompareString.Replace("'", "")
                    End If
                    strValuePart = "'%" & CompareString & "'"
                    strResult = " " & strLogicalOperator & strFieldPart & " " & strRelationalOperator & " " & strValuePart

                Case " contains "
                    strRelationalOperator = "LIKE "
                    ' contains puts % on both sides of the escaped value.
                    CompareString = Mid$(strValuePart, 2, Len(strValuePart) - 2)
                    Dim linearString As String = String.Empty
                    For loopindex As Integer = 0 To CompareString.Length - 1
                        Dim valuecharector As Char = Nothing
                        valuecharector = CompareString(loopindex)
                        linearString = linearString + replacespecialacharacter(valuecharector)
                        valuecharector = Nothing

                    Next
                    CompareString = linearString
                    If CompareString.Contains("'") Then
                        CompareString = CompareString.Replace("'", "")
                    End If

                    strValuePart = "'%" & CompareString & "%'"
                    strResult = " " & strLogicalOperator & strFieldPart & " " & strRelationalOperator & " " & strValuePart

                Case Else
                    ' =, <> and the numeric comparisons reach this branch, and the entry text is
                    ' returned as it is, keeping its prefix, parentheses and quotes.
                    strResult = strFilterValue
            End Select

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
            System.Reflection.MethodBase.GetCurrentMethod().Name, _
            Err.Number, ex.Message)
        End Try

        ' After an exception strResult is still empty, so a failing entry contributes nothing but
        ' the separating spaces to the combined expression.
        Return strResult

    End Function

    ''' <summary>
    ''' Escapes one character for a LIKE pattern by wrapping it in brackets: [ becomes [[], ]
    ''' becomes []] and % becomes [%]; any other input comes back unchanged. Callers pass one Char
    ''' at a time, converted to a String.
    ''' </summary>
    Private Function replacespecialacharacter(ByVal orginalstring As String) As String
        replacespecialacharacter = String.Empty
        If String.Equals(orginalstring, "[") Then
            orginalstring = orginalstring.Replace("[", "[[]")
            replacespecialacharacter = orginalstring
            Exit Function
        ElseIf String.Equals(orginalstring, "]") Then
            orginalstring = orginalstring.Replace("]", "[]]")
            replacespecialacharacter = orginalstring
            Exit Function
        ElseIf String.Equals(orginalstring, "%") Then
            orginalstring = orginalstring.Replace("%", "[%]")
            replacespecialacharacter = orginalstring
            Exit Function
        ElseIf String.Equals(orginalstring, "[]") Then
            orginalstring = orginalstring.Replace("[]", "[[]]")
            replacespecialacharacter = orginalstring
            Exit Function
        Else
            replacespecialacharacter = orginalstring
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Reverses the escapes of replacespecialacharacter over a whole value. The branches are tested
    ''' in order and each returns after a single Replace, so only one kind of escape is reversed per
    ''' call; in a value holding both [[] and []], only [[] is turned back.
    ''' </summary>
    Private Function Undoreplacespecilacharacter(ByVal orginalstring As String) As String

        Undoreplacespecilacharacter = String.Empty

        If orginalstring.Contains("[[]") Then
            orginalstring = orginalstring.Replace("[[]", "[")
            Undoreplacespecilacharacter = orginalstring
            Exit Function
        ElseIf orginalstring.Contains("[]]") Then
            orginalstring = orginalstring.Replace("[]]", "]")
            Undoreplacespecilacharacter = orginalstring
            Exit Function
        ElseIf orginalstring.Contains("[%]") Then
            orginalstring = orginalstring.Replace("[%]", "%")
            Undoreplacespecilacharacter = orginalstring
            Exit Function
        ElseIf String.Equals(orginalstring, "[[]]") Then
            orginalstring = orginalstring.Replace("[]", "[[]]")
            Undoreplacespecilacharacter = orginalstring
            Exit Function
        Else
            Undoreplacespecilacharacter = orginalstring
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Parses the filter expression from the filter query list box.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ParseFilterQueryToActiveForm() As String

        ' Each entry is converted on its own by MakeExecutableFilterQuery and appended after two
        ' spaces, and the AND or OR joining two entries comes from the entry's own prefix. For
        ' example, [A] = 'x' followed by AND [B] starts with 'y' gives '  [A] = 'x'   AND [B]
        ' LIKE  'y%''. An empty list gives an empty string.
        Dim SqlString As String = String.Empty
        Dim filterExpression As String = String.Empty
        Dim arrFiltercondition As String() = Nothing
        Dim arrFiltervalue As String() = Nothing

        Try
            For Each relationalExpression As String In Me.FilterQueryListBox.Items
                'get the filter condition from the filter query list box and make a filter expression
                'which is the excecutable one when the filter has been excecuted.
                SqlString = MakeExecutableFilterQuery(relationalExpression)

                'add each filter expression to recreate the filter for you

                filterExpression = filterExpression & Space(2) & SqlString

            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
            System.Reflection.MethodBase.GetCurrentMethod().Name, _
            Err.Number, ex.Message)
        End Try

        ' If an exception stops the loop, the part built so far is returned.
        Return filterExpression

    End Function

    ''' <summary>
    ''' Validates the user inputed data to be shown in the filter
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetValidUserData() As Boolean

        ' Validation has two steps: the first entry must not begin with OR or AND once its
        ' parentheses are taken off, and then parentheses are counted over all entries. On failure
        ' it shows its own message and returns False.
        Dim IsDataValid As Boolean = False
        Dim blnMissCloseBracketStatus As Boolean = False
        Dim intOpenBracketPosition As Integer = 0
        Dim intCloseBracketPosition As Integer = 0
        Dim condition As String = Nothing


        Try
            If Not (Me.FilterQueryListBox Is Nothing) AndAlso (Me.FilterQueryListBox.Items.Count >= 0) Then
                If Me.FilterQueryListBox.Items.Count > 0 Then
                    'trims the (  ) brackets from the starting and ending position as they mean nothing in this case.
                    condition = Me.FilterQueryListBox.Items(0).ToString
                    ' Parentheses are removed from the first entry only, so that the keyword test
                    ' below sees the entry's opening word; for (AND [B] = 'x' the test sees AND
                    ' [B] = 'x' and rejects it. Each Replace removes every parenthesis of that
                    ' kind at once.
                    For index As Integer = 0 To condition.Length - 2
                        If condition(index) = "(" AndAlso (condition.StartsWith("(")) Then
                            condition = condition.Replace("(", "")
                        ElseIf condition(index) = ")" AndAlso (condition.EndsWith(")")) Then
                            condition = condition.Replace(")", "")
                        End If
                    Next

                    'checks if the filetr conmdition starts with OR or AND, if so nullifies it.
                    If Not condition.StartsWith("OR") AndAlso Not condition.StartsWith("AND") Then

                        ' The open and close counters run across all entries and are compared
                        ' after each one, so each entry on its own must carry as many leading ( as
                        ' trailing ). For example, (A followed by AND B) fails at the first entry
                        ' with totals 1 and 0.
                        For Each relationalValue As String In Me.FilterQueryListBox.Items
                            ' The loop bound comes from the entry's starting length. Each pass
                            ' that still sees a leading ( or a trailing ) trims it and counts it.
                            For index As Integer = 1 To relationalValue.Length - 1
                                If relationalValue.StartsWith("(") Then
                                    relationalValue = relationalValue.Substring(index)
                                    intOpenBracketPosition = intOpenBracketPosition + 1
                                End If

                                If relationalValue.EndsWith(")") Then
                                    relationalValue = relationalValue.Substring(0, relationalValue.Length - 1)
                                    intCloseBracketPosition = intCloseBracketPosition + 1
                                End If

                            Next
                            If intOpenBracketPosition = intCloseBracketPosition Then
                                blnMissCloseBracketStatus = True
                                IsDataValid = True
                            Else
                                blnMissCloseBracketStatus = False
                                IsDataValid = False
                                MessageBox.Show("Missing brackets in filter expression.", _
                                                "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit For
                            End If
                        Next

                        If Me.FilterQueryListBox.Items.Count = 0 Then
                            IsDataValid = True
                        End If
                    Else
                        ' The first entry starts with OR or AND. This happens when the first entry
                        ' is deleted and the next one, which carries a prefix, moves up;
                        ' IsDataValid stays False.
                        MessageBox.Show("The filter expression is invalid.", _
                                        "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Else
                    ' An empty list is valid, so OK can close with no conditions.
                    IsDataValid = True
                End If
            End If
        Catch ex As Exception
            ' Any exception makes the data invalid and is logged rather than shown to the user.
            IsDataValid = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
             "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
             System.Reflection.MethodBase.GetCurrentMethod().Name, _
             Err.Number, ex.Message)
        Finally
        End Try
        Return IsDataValid
    End Function


    ''' <summary>
    ''' Add the filter expression to the listbox.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddFilterQueryToListBox() As String

        ' Builds one entry from the three inputs in the shape the parsers expect: the field in
        ' brackets, the operator, and the typed value in single quotes. For example, Name, starts
        ' with and ab give [Name] starts with 'ab'. Returning Nothing tells the callers not to add
        ' anything.
        Dim selectedfield As String = String.Empty
        Dim selectedoperator As String = String.Empty
        Dim selectedvalue As String = String.Empty
        Dim filterExpresion As String = String.Empty

        Try
            ' SelectedItem is Nothing when no field is chosen, so ToString throws; the exception
            ' is logged and the empty initial string is returned instead of Nothing.
            selectedfield = Me.FieldComboBox.SelectedItem.ToString
            selectedoperator = Me.OperatorComboBox.SelectedItem.ToString

            ' An empty box and a box holding only white space are refused with the same message.
            ' The value itself is not trimmed, so leading or trailing spaces stay inside the
            ' quotes.
            If Not String.Equals(Me.ConditonTextBox.Text, "") Then
                If (Trim(Me.ConditonTextBox.Text).Length <> 0) Then
                    selectedvalue = "'" & Me.ConditonTextBox.Text & "'"
                    filterExpresion = "[" & selectedfield & "] " & selectedoperator & " " & selectedvalue
                Else
                    MessageBox.Show("Enter the filter condition to proceed.", _
                                    "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return Nothing
                End If
            Else
                MessageBox.Show("Enter the filter condition to proceed.", _
                  "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return Nothing
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                    "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                    System.Reflection.MethodBase.GetCurrentMethod().Name, _
                    Err.Number, ex.Message)
        End Try

        Return filterExpresion

    End Function

    ''' <summary>
    ''' This function is used to add the filter condt to the filter condition list box 
    ''' by clicking on Add filter button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub AddFilterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFilterButton.Click
        ' The button caption doubles as state. &Add to Filter means no condition has been added
        ' yet, so the first entry goes in without a prefix and the caption switches to '&AND' to
        ' Filter; after that every entry is prefixed with AND.
        Dim strExpressionToBeAdded As String = String.Empty
        Try
            strExpressionToBeAdded = Me.AddFilterQueryToListBox()

            If Me.AddFilterButton.Text = "&Add to Filter" And Not strExpressionToBeAdded Is Nothing Then
                Me.AddFilterButton.Text = Nothing
                Me.AddFilterButton.Text = "'&AND' to Filter"
            ElseIf Me.AddFilterButton.Text = "'&AND' to Filter" Or Me.AddFilterButton.Text = "'AND' to Filter" And Not strExpressionToBeAdded Is Nothing Then
                If Not strExpressionToBeAdded Is Nothing Then
                    strExpressionToBeAdded = "AND " & strExpressionToBeAdded
                End If
            End If
            ' Adding a condition enables the editing buttons. The delete-bracket buttons start
            ' disabled because a new entry has no brackets.
            If Not strExpressionToBeAdded Is Nothing Then
                Me.CloseBracketsButton.Enabled = True
                Me.OpenBracketsButton.Enabled = True
                Me.DeleteCloseBracketsButton.Enabled = False
                Me.DeleteOpenBracketsButton.Enabled = False
                Me.ORFilterButton.Enabled = True
                Me.ClearButton.Enabled = True
                Me.ClearFilterButton.Enabled = True
                Me.DeleteButton.Enabled = True
                Me.FilterQueryListBox.Items.Add(strExpressionToBeAdded)
                ' Selecting the new entry makes it the target of the bracket buttons and can raise
                ' SelectedIndexChanged, which then sets the delete-bracket buttons for it.
                Me.FilterQueryListBox.SetSelected(Me.FilterQueryListBox.Items.Count - 1, True)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
             "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
             System.Reflection.MethodBase.GetCurrentMethod().Name, _
             Err.Number, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' This function is used to clear all the filter conditions from the 
    ''' filter condition list box by clicking on the Clear button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click

        Try

            ' Empties the list and returns the buttons and caption to their starting state, so the
            ' next added condition is a first one without a prefix. Unlike the Clear Filter
            ' button, it leaves blnClearFilterApplied unchanged.
            Me.FilterQueryListBox.Items.Clear()
            Me.CloseBracketsButton.Enabled = False
            Me.OpenBracketsButton.Enabled = False
            Me.DeleteCloseBracketsButton.Enabled = False
            Me.DeleteOpenBracketsButton.Enabled = False
            Me.ORFilterButton.Enabled = False
            Me.ClearButton.Enabled = False
            Me.DeleteButton.Enabled = False
            Me.ClearFilterButton.Enabled = False
            Me.AddFilterButton.Text = "&Add to Filter"

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
            System.Reflection.MethodBase.GetCurrentMethod().Name, _
            Err.Number, ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' This function is used to add the filter condt to the filter condition list box
    ''' with 'OR' condition by clicking on Add filter button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ORFilterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ORFilterButton.Click
        Dim ORfilterExpression As String = String.Empty
        Try
            'Calls a function to add the filter expression.
            ORfilterExpression = Me.AddFilterQueryToListBox()

            ' OR is followed by two spaces, unlike the single space after AND, and the caption is
            ' left as it is, so a later plain add still uses AND. MakeExecutableFilterQuery skips
            ' only OR and one space, so its remainder starts with a space before the field.
            If Not ORfilterExpression Is Nothing Then
                ORfilterExpression = "OR  " & ORfilterExpression
                Me.FilterQueryListBox.Items.Add(ORfilterExpression)
                Me.FilterQueryListBox.SetSelected(Me.FilterQueryListBox.Items.Count - 1, True)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                 "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                 System.Reflection.MethodBase.GetCurrentMethod().Name, _
                 Err.Number, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This function is used to removethe selected filter condition from the filter 
    ''' condition list box.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        Dim intCurrentselectedIndex As Integer = 0
        Try
            ' Without a selection nothing is removed, and the user is told to select an entry.
            If Me.FilterQueryListBox.SelectedIndex >= 0 Then
                intCurrentselectedIndex = Me.FilterQueryListBox.SelectedIndex
                If Not Me.FilterQueryListBox.SelectedItem Is Nothing Then
                    ' Items.Remove removes the first entry equal to the selected text, so with two
                    ' identical entries the earlier one goes even if the later one was selected.
                    Me.FilterQueryListBox.Items.Remove(Me.FilterQueryListBox.SelectedItem.ToString)
                End If
                ' Keeps the selection at the same position, or moves it to the new last entry when
                ' the last one was removed; with three entries, deleting index 2 leaves two and
                ' selects index 1. On an emptied list this sets -1, which clears the selection.
                If Not intCurrentselectedIndex = Me.FilterQueryListBox.Items.Count Then
                    Me.FilterQueryListBox.SelectedIndex = intCurrentselectedIndex
                Else
                    Me.FilterQueryListBox.SelectedIndex = Me.FilterQueryListBox.Items.Count - 1
                End If
                ' When nothing is left, the form returns to its starting state as in
                ' ClearButton_Click. Otherwise the entries stay as they are, so a new first entry
                ' may still carry its AND or OR prefix, which GetValidUserData rejects.
                If Me.FilterQueryListBox.Items.Count = 0 Then
                    Me.FilterQueryListBox.Items.Clear()
                    Me.CloseBracketsButton.Enabled = False
                    Me.OpenBracketsButton.Enabled = False
                    Me.DeleteCloseBracketsButton.Enabled = False
                    Me.DeleteOpenBracketsButton.Enabled = False
                    Me.ORFilterButton.Enabled = False
                    Me.ClearFilterButton.Enabled = False
                    Me.ClearButton.Enabled = False
                    Me.DeleteButton.Enabled = False
                    Me.AddFilterButton.Text = "&Add to Filter"
                Else
                    Dim FilterCondition As String = Me.FilterQueryListBox.Items(0).ToString
                    If FilterCondition.StartsWith("OR") Then
                        FilterCondition = FilterCondition.Replace("OR", "")
                    ElseIf FilterCondition.StartsWith("AND") Then
                        FilterCondition = FilterCondition.Replace("AND", "")
                    End If
                End If
            Else
                MessageBox.Show("Select the filter condition to delete it.", _
                        "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
                 "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
                 System.Reflection.MethodBase.GetCurrentMethod().Name, _
                 Err.Number, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' This function is used to delete the close brackets ',')' for a selected 
    ''' filter condition in the filter condition list box by clicking on 
    ''' delete button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DeleteCloseBracketsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteCloseBracketsButton.Click
        Dim strFilterString As String = String.Empty
        Dim intPositionToBeDeleted As Integer = 0
        Try

            ' Removes one trailing ) per click from the selected entry and writes the shortened
            ' text back at the same index.
            If Me.FilterQueryListBox.SelectedIndex >= 0 Then

                intPositionToBeDeleted = Me.FilterQueryListBox.SelectedIndex
                strFilterString = Me.FilterQueryListBox.SelectedItem.ToString

                If strFilterString.EndsWith(")") Then
                    strFilterString = strFilterString.Remove(strFilterString.Length - 1, 1)

                    Me.FilterQueryListBox.Items(intPositionToBeDeleted) = strFilterString
                    ' Reselecting keeps the edited entry as the current one for further clicks.
                    Me.FilterQueryListBox.SetSelected(intPositionToBeDeleted, True)

                    ' The button stays enabled while more ) remain, so repeated clicks remove them
                    ' one at a time.
                    If Not strFilterString.EndsWith(")") Then
                        Me.DeleteCloseBracketsButton.Enabled = False
                    End If
                Else
                    ' An entry without a trailing ) disables the button.
                    Me.DeleteCloseBracketsButton.Enabled = False
                End If
            Else
                MessageBox.Show("Select the filter condition to delete close brackets.", _
                        "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
              "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
              System.Reflection.MethodBase.GetCurrentMethod().Name, _
              Err.Number, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This function is used to delete the open brackets , '(' for a selected
    ''' filter condition in the filter condition list box by clicking on 
    ''' delete button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DeleteOpenBracketsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteOpenBracketsButton.Click
        Dim strFilterString As String = String.Empty
        Dim intPositionToBeDeleted As Integer = 0
        Try

            If Me.FilterQueryListBox.SelectedIndex >= 0 Then

                intPositionToBeDeleted = Me.FilterQueryListBox.SelectedIndex
                strFilterString = Me.FilterQueryListBox.SelectedItem.ToString

                ' Mirrors the close-bracket handler for a leading (; an entry without one leaves
                ' the button as it is.
                If strFilterString.StartsWith("(") Then
                    strFilterString = strFilterString.Remove(0, 1)

                    Me.FilterQueryListBox.Items(intPositionToBeDeleted) = strFilterString
                    Me.FilterQueryListBox.SetSelected(intPositionToBeDeleted, True)

                    If Not strFilterString.StartsWith("(") Then
                        Me.DeleteOpenBracketsButton.Enabled = False
                    End If

                End If
            Else
                MessageBox.Show("Select the filter condition to delete open brackets.", _
                  "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
               "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, _
               Err.Number, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This function is used to insert the open brackets ,'(' to the selected 
    ''' filter condition in the filter condition list box by clicking on 
    ''' Add filter button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OpenBracketsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenBracketsButton.Click

        Dim strFilterString As String = String.Empty
        Dim intPositionToStartAdding As Integer = 0
        Try
            If Me.FilterQueryListBox.SelectedIndex >= 0 Then

                intPositionToStartAdding = Me.FilterQueryListBox.SelectedIndex
                strFilterString = Me.FilterQueryListBox.Items(intPositionToStartAdding).ToString

                If Not strFilterString Is Nothing Then
                    ' The ( goes in front of everything, including an AND or OR prefix, so AND [B]
                    ' = 'x' becomes (AND [B] = 'x'. Each click adds one more, and nothing limits
                    ' the count.
                    strFilterString = "(" + strFilterString
                    Me.FilterQueryListBox.Items(intPositionToStartAdding) = strFilterString
                    Me.FilterQueryListBox.SetSelected(intPositionToStartAdding, True)
                    ' The entry now starts with (, so deleting it becomes possible.
                    Me.DeleteOpenBracketsButton.Enabled = True
                End If

            Else
                MessageBox.Show("Select the filter condition to insert open brackets.", _
                     "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
               "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
               System.Reflection.MethodBase.GetCurrentMethod().Name, _
               Err.Number, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This function is used to add the close brackets, ')' to the selected 
    ''' filter condition in the filter condition list box by clicking on 
    ''' Add filter button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CloseBracketsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBracketsButton.Click

        Dim strFilterString As String = String.Empty
        Dim intPositionToStartAdding As Integer = 0

        Try
            If Me.FilterQueryListBox.SelectedIndex >= 0 Then

                intPositionToStartAdding = Me.FilterQueryListBox.SelectedIndex
                strFilterString = Me.FilterQueryListBox.Items(intPositionToStartAdding).ToString

                If Not strFilterString Is Nothing Then
                    ' The ) is appended after the quoted value, so [A] = 'x' becomes [A] = 'x').
                    strFilterString = strFilterString + ")"
                    Me.FilterQueryListBox.Items(intPositionToStartAdding) = strFilterString
                    Me.FilterQueryListBox.SetSelected(intPositionToStartAdding, True)
                    ' The entry now ends with ), so deleting it becomes possible.
                    Me.DeleteCloseBracketsButton.Enabled = True
                End If
            Else
                MessageBox.Show("Select the filter condition to insert close brackets.", _
                   "ARK Analyzer Tool", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
              "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
              System.Reflection.MethodBase.GetCurrentMethod().Name, _
              Err.Number, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This function is used to check if the selected filter condition has 
    ''' closing and opening brackets.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FilterQueryListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterQueryListBox.SelectedIndexChanged

        Dim FilterCondition As String = String.Empty
        Try
            ' Keeps the two delete-bracket buttons in step with the selected entry: each is
            ' enabled only when the entry starts with ( or ends with ), respectively. With no
            ' selection, both keep their previous state.
            If Me.FilterQueryListBox.Items.Count > 0 Then
                If Not Me.FilterQueryListBox.SelectedItem Is Nothing Then
                    FilterCondition = Me.FilterQueryListBox.Items(Me.FilterQueryListBox.SelectedIndex)
                    If Not FilterCondition Is Nothing And Not FilterCondition = "" Then
                        If FilterCondition.StartsWith("(") Then
                            Me.DeleteOpenBracketsButton.Enabled = True
                        Else
                            Me.DeleteOpenBracketsButton.Enabled = False
                        End If
                        If FilterCondition.EndsWith(")") Then
                            Me.DeleteCloseBracketsButton.Enabled = True
                        Else
                            Me.DeleteCloseBracketsButton.Enabled = False
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
           "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
           System.Reflection.MethodBase.GetCurrentMethod().Name, _
           Err.Number, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Process the filter condition to the active form.
    ''' </summary>
    ''' <param name="selectedfield"></param>
    ''' <param name="selectedoperator"></param>
    ''' <param name="UserValueText"></param>
    ''' <remarks></remarks>
    Sub ProcessToFilterDataset(ByVal selectedfield As String, ByVal selectedoperator As String, ByVal UserValueText As String) Implements ARK_Data_Management.TrackFilterClass.ProcessToFilterDataset


    End Sub
    ''' <summary>
    ''' Process the start event.
    ''' </summary>
    ''' <param name="sourceModule"></param>
    ''' <remarks></remarks>
    Sub FilterStart(Optional ByVal sourceModule As Object = Nothing) Implements ARK_Data_Management.TrackFilterClass.FilterStart
        ' sourceModule is not read; starting the filter only builds the expression from the
        ' current list.
        ExcecuteFilterQuery()
    End Sub


    ''' <summary>
    ''' Clears the already applied filters.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearFilterButton.Click
        Try

            ' Performs the same reset as ClearButton_Click and also sets the clear flag that
            ' callers read through blnClearFilterApplied. The form stays open, and
            ' blnFilterApplied is not changed.
            Me.FilterQueryListBox.Items.Clear()
            Me.CloseBracketsButton.Enabled = False
            Me.OpenBracketsButton.Enabled = False
            Me.DeleteCloseBracketsButton.Enabled = False
            Me.DeleteOpenBracketsButton.Enabled = False
            Me.ORFilterButton.Enabled = False
            Me.ClearButton.Enabled = False
            Me.DeleteButton.Enabled = False
            Me.ClearFilterButton.Enabled = False
            Me.AddFilterButton.Text = "&Add to Filter"
            ' Set only after the list is emptied, so if any step above throws, the flag keeps its
            ' earlier value.
            _blnClearFilterApplied = True


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
            System.Reflection.MethodBase.GetCurrentMethod().Name, _
            Err.Number, ex.Message)
        End Try


    End Sub
    ''' <summary>
    ''' Checks KeyUp event to filter apply by pressinf enter key.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ConditonTextBox_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ConditonTextBox.KeyUp
        Try

            ' KeyData includes modifier flags, so only a plain Enter matches; Shift+Enter does
            ' not.
            If e.KeyData = Keys.Return Then

                ' Enter applies the list as it stands. The typed value is not added and
                ' GetValidUserData is not run, so unbalanced brackets or a leading AND are not
                ' caught here.
                If FilterQueryListBox.Items.Count > 0 Then
                    _blnFilterApplied = True

                End If
                ' The form closes on Enter even when the list is empty, and in that case the
                ' applied flag keeps its earlier value.
                Me.Close()
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog( _
            "ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, _
            System.Reflection.MethodBase.GetCurrentMethod().Name, _
            Err.Number, ex.Message)
        End Try
    End Sub

    
End Class
