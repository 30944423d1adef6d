' Manages a list of remote server names in a dialog. On load it fills the list from a
' comma-separated string returned by DataBase.LoadServers. Adding a name first checks it by
' opening a remote IIS ServerManager and reading its sites, then stores it in uppercase if it is
' not already listed. OK saves the whole list with AddServerToDB and picks one server into the
' public fields _serverName and _isValidServer for the caller to read after the dialog closes. In
' report modes that pick comes from the selection captured by lstServerList_Click; otherwise it is
' the first item, unless _isStartFromTools is set.
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common

Public Class ConnectServer

#Region "Declarations"
    ''' <summary>
    ''' Set True only by OK outside report modes when the list is not empty and _isStartFromTools is
    ''' False; Cancel resets it to False.
    ''' </summary>
    Public _isValidServer As Boolean = False
    Public _serverName As String
    ''' <summary>
    ''' When True, emptying the list leaves OK enabled, and OK outside report modes leaves
    ''' _serverName and _isValidServer unchanged.
    ''' </summary>
    Public _isStartFromTools As Boolean = False
    ''' <summary>
    ''' Filled by lstServerList_Click with the selected item in either report mode; OK copies it
    ''' into _serverName.
    ''' </summary>
    Public serverSelectionforBuiltinReports As String
#End Region
#Region "procedure Sections"
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim objDatabase As New DataBase
        Try
            ' With ShowDialog, setting this alone ends the dialog once the handler returns. If the
            ' save below throws, it is reset so the dialog stays open.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Dim tmp As List(Of String) = New List(Of String)
            Dim item As String

            For Each item In Me.lstServerList.Items
                tmp.Add(item)
            Next
            ' The whole current list is saved, even when it is empty, before any server is chosen.
            objDatabase.AddServerToDB(tmp)
            If MainForm.BuiltinReportSelected Or MainForm.IsComparisonReports Then
                If Me.lstServerList.Items.Count <> 0 Then
                    ' Calling the click handler directly re-reads SelectedItem, so a selection
                    ' made by SetSelected in Load or AddServer is captured even if the user never
                    ' clicked.
                    lstServerList_Click(sender, e)
                    _serverName = serverSelectionforBuiltinReports
                    ' With nothing selected, SelectedItem converts to Nothing, so the first item
                    ' is used instead; _isValidServer is not set on this path.
                    If _serverName = Nothing Then
                        If Me.lstServerList.Items.Count <> 0 Then
                            _serverName = lstServerList.Items(0).ToString
                        End If
                    End If
                End If
            Else
                If Me.lstServerList.Items.Count <> 0 And _isStartFromTools = False Then
                    _serverName = lstServerList.Items(0).ToString
                    _isValidServer = True
                End If
            End If
            Me.Close()
        Catch ex As Exception
            ' The save or selection failed, so the OK result set above is undone to keep the
            ' dialog open; the error is only logged.
            Me.DialogResult = Windows.Forms.DialogResult.None
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Connect Server", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            objDatabase = Nothing
        End Try
    End Sub

    Private Sub AddServer(ByVal servername As String)
        Dim m_svrManger As Microsoft.Web.Administration.ServerManager = Nothing
        Dim checkConnection As Boolean
        Try
            checkConnection = False
            ' The argument is replaced by the trimmed, uppercased text box value, so the checks
            ' below work on what the box holds.
            servername = UCase(Trim(txtServerName.Text))
            If Len(servername) = 0 Then
                MsgBox("Please enter server name.", MsgBoxStyle.Information)
                txtServerName.Focus()
                Exit Sub
            End If

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Try
                ' Reading Sites forces a real connection to the remote server; any failure falls
                ' into the catch below and marks the name unreachable instead of adding it.
                m_svrManger = Microsoft.Web.Administration.ServerManager.OpenRemote(servername)
                Dim sites As Microsoft.Web.Administration.SiteCollection
                sites = m_svrManger.Sites
            Catch eRPCServer As Exception
                If TypeOf eRPCServer Is System.Runtime.InteropServices.COMException Then
                    Dim err As System.Runtime.InteropServices.COMException
                    err = CType(eRPCServer, System.Runtime.InteropServices.COMException)
                    ' This COM code is shown with a plain message; other COM codes show the code
                    ' in hex followed by the exception text.
                    If err.ErrorCode = &H800706BA Then
                        MsgBox("RPC server is unavailable.", MsgBoxStyle.Information)
                    Else
                        MsgBox(Hex(err.ErrorCode) + vbCrLf + err.Message, MsgBoxStyle.Information)
                    End If
                Else
                    If TypeOf eRPCServer Is System.UnauthorizedAccessException Then
                        MsgBox("Access is denied.", MsgBoxStyle.Information)
                    Else
                        MsgBox(eRPCServer.Message, MsgBoxStyle.Information)
                    End If
                End If
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectServer", System.Reflection.MethodBase.GetCurrentMethod().Name, eRPCServer.Message)
                System.Windows.Forms.Cursor.Current = Cursors.Default
                checkConnection = True
            End Try
            ' On a failed connection nothing is added; the text stays in the box, fully selected,
            ' so the user can correct it.
            If checkConnection = True Then
                txtServerName.Focus()
                txtServerName.SelectionStart = 0
                txtServerName.SelectionLength = Len(txtServerName.Text)
                txtServerName.Select()
                Exit Sub
            End If


            Dim ServerExistddInListbox As Boolean
            ServerExistddInListbox = False

            Dim serverExistsDDInListbox As String

            ' Exact string comparison; because the new name is uppercase, it only matches items
            ' that are stored in uppercase.
            For Each serverExistsDDInListbox In Me.lstServerList.Items
                If serverExistsDDInListbox = servername Then
                    MsgBox("Server already added.", MsgBoxStyle.Information)
                    ServerExistddInListbox = True
                End If
            Next
            If ServerExistddInListbox = False Then
                Me.lstServerList.Items.Add(servername)
                ' Selects the first entry rather than the new one, so OK in a report mode returns
                ' the first server unless the user clicks another.
                Me.lstServerList.SetSelected(0, True)
                ' Always true after the add, and it re-enables the buttons that Load or a removal
                ' may have disabled.
                If lstServerList.Items.Count <> 0 Then
                    Me.btnRemoveAll.Enabled = True
                    Me.btnRemove.Enabled = True
                    Me.OK_Button.Enabled = True
                End If
                Me.txtServerName.Clear()
            Else
                txtServerName.SelectionStart = 0
                txtServerName.SelectionLength = Len(txtServerName.Text)
                txtServerName.Select()
            End If
            txtServerName.Focus()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectServer", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ' Runs on every exit path, including the early Exit Sub statements, so the remote
            ' manager is always disposed.
            If Not m_svrManger Is Nothing Then
                m_svrManger.Dispose()
                m_svrManger = Nothing
            End If
        End Try
    End Sub
    Private Sub txtServerName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtServerName.KeyPress
        ' Uppercases each typed key so the box already shows the stored form; pasted text bypasses
        ' this, which is why AddServer uppercases again.
        e.KeyChar = UCase(e.KeyChar)
    End Sub

    Private Sub btnAddServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddServer.Click
        Try
            Dim servername As String = String.Empty
            servername = UCase(Trim(txtServerName.Text))
            If Len(servername) = 0 Then
                MsgBox("Please enter server name.", MsgBoxStyle.Information)
                txtServerName.Focus()
                Exit Sub
            End If
            AddServer(servername)

        Catch ex As Exception
            ' AddServer catches its own exceptions, so this handler mostly sees failures raised
            ' before AddServer's body can run, such as the IIS administration assembly failing to
            ' load, which is why the message points to IIS.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectServer", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            MessageBox.Show("ARKIIS is unable to proceed." + ControlChars.CrLf + ControlChars.CrLf + "Please ensure IIS 7.x is installed on the computer running ARKIIS.", "ARKIIS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            If Me.lstServerList.SelectedIndex <> -1 Then
                ' The index is saved before removal so the selection stays in the same place.
                ' Example: with three items, removing index 2 leaves two, so the index is clamped
                ' to 1 and the new last item is selected.
                Dim selectedIndex As Int32 = Me.lstServerList.SelectedIndex
                Me.lstServerList.Items.Remove(Me.lstServerList.SelectedItem)
                If Me.lstServerList.Items.Count = 0 Then
                    Me.btnRemove.Enabled = False
                    Me.btnRemoveAll.Enabled = False
                    ' When started from tools, OK stays enabled so an empty list can still be
                    ' saved.
                    If _isStartFromTools = False Then Me.OK_Button.Enabled = False
                Else
                    If selectedIndex > Me.lstServerList.Items.Count - 1 Then
                        selectedIndex = Me.lstServerList.Items.Count - 1
                    End If
                    Me.lstServerList.SetSelected(selectedIndex, True)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectServer", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub btnRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Try

            ' Only the on-screen list is cleared; the stored list changes only when OK saves it.
            Me.lstServerList.Items.Clear()
            Me.btnRemove.Enabled = False
            Me.btnRemoveAll.Enabled = False
            If _isStartFromTools = False Then Me.OK_Button.Enabled = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectServer", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub ConnectServer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim objDatabase As New DataBase
            Dim aidm As [String]

            Dim _ArrayofServer As String() = Nothing
            Dim _serverlist As String = String.Empty
            ' Empty segments, such as those produced by "A,,B" or a trailing comma, are skipped by
            ' the Len check below, because a zero length converts to False.
            _serverlist = objDatabase.LoadServers(False, "")
            _ArrayofServer = Split(_serverlist, ",", , CompareMethod.Binary)
            For Each aidm In _ArrayofServer
                If Len(aidm) Then
                    Me.lstServerList.Items.Add(aidm)
                End If
            Next
            ' OK_Button is not changed here, so its starting enabled state comes from the form
            ' designer.
            If Me.lstServerList.Items.Count <> 0 Then
                Me.lstServerList.SetSelected(0, True)
            Else
                Me.btnRemove.Enabled = False
                Me.btnRemoveAll.Enabled = False
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectServer", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' Leaves _serverName untouched; any edits to the list are discarded because only OK
            ' saves them.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            _isValidServer = False
            Me.Close()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConnectServer", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub


    Private Sub lstServerList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstServerList.Click
        Try
            ' Built-in report mode also pushes the selection into the shared
            ' SelectedServerinConnectServer of WebSites and ApplicationPools, while comparison
            ' mode sets only the local field; with no selection, all of them become Nothing.
            If MainForm.BuiltinReportSelected = True Then
                serverSelectionforBuiltinReports = CType(Me.lstServerList.SelectedItem, String)
                WebSites.SelectedServerinConnectServer = CType(Me.lstServerList.SelectedItem, String)
                ApplicationPools.SelectedServerinConnectServer = CType(Me.lstServerList.SelectedItem, String)

            ElseIf MainForm.IsComparisonReports = True Then
                serverSelectionforBuiltinReports = CType(Me.lstServerList.SelectedItem, String)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Connect Server", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
#End Region
End Class
