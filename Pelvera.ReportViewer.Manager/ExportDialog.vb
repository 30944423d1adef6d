Imports System.IO
''' <summary>
''' Asks for the export format, the folder (or a time-stamped sub-folder of it) and the file name.
''' </summary>
Friend Class ExportDialog
    Inherits Form
    ''' <summary>
    ''' The list-only style limits Text to one of the added items, which is what Format returns.
    ''' </summary>
    Private ReadOnly _formatBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Left = 100, .Top = 12, .Width = 120}
    Private ReadOnly _folderBox As New TextBox With {.Left = 100, .Top = 42, .Width = 260}
    Private ReadOnly _fileBox As New TextBox With {.Left = 100, .Top = 72, .Width = 260}
    Private ReadOnly _stampBox As New CheckBox With {.Text = "Export to a &time-stamped sub-folder", .Left = 100, .Top = 100, .Width = 260}

    Public Sub New(ByVal folder As String, ByVal fileName As String)
        Text = "Export"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(410, 170)
        _formatBox.Items.AddRange({"HTML", "CSV", "MDB", "PDF", "TIFF", "XLS"})
        ' Selecting the first item makes HTML the default and keeps Format from ever being empty.
        _formatBox.SelectedIndex = 0
        _folderBox.Text = folder
        _fileBox.Text = fileName
        Dim browse As New Button With {.Text = "...", .Left = 366, .Top = 41, .Width = 30}
        AddHandler browse.Click, Sub()
                                     ' The chooser opens at whatever folder is typed, and the box
                                     ' changes only when the user confirms.
                                     Using chooser As New FolderBrowserDialog With {.SelectedPath = _folderBox.Text}
                                         If chooser.ShowDialog(Me) = DialogResult.OK Then _folderBox.Text = chooser.SelectedPath
                                     End Using
                                 End Sub
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Left = 240, .Top = 133}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Left = 321, .Top = 133}
        ' OK stays off while the folder or the file name is empty.
        Dim checkNames As EventHandler = Sub() ok.Enabled = _folderBox.TextLength > 0 AndAlso _fileBox.TextLength > 0
        AddHandler _folderBox.TextChanged, checkNames
        AddHandler _fileBox.TextChanged, checkNames
        ' A first run by hand sets OK's state before any text changes, so a dialog opened with an
        ' empty folder or file name starts with OK disabled.
        checkNames(Me, EventArgs.Empty)
        ' With these set, Enter presses OK and Escape presses Cancel. Each button's DialogResult
        ' closes the modal dialog with that result.
        AcceptButton = ok
        CancelButton = cancel
        Controls.AddRange({New Label With {.Text = "Format:", .Left = 12, .Top = 15, .Width = 85}, _formatBox,
                           New Label With {.Text = "Folder:", .Left = 12, .Top = 45, .Width = 85}, _folderBox, browse,
                           New Label With {.Text = "File name:", .Left = 12, .Top = 75, .Width = 85}, _fileBox, _stampBox, ok, cancel})
    End Sub

    Public ReadOnly Property Format As String
        Get
            Return _formatBox.Text
        End Get
    End Property

    ''' <summary>The folder, or its sub-folder named after the time (yyyy-MM-d H.m.s) when that is asked for.</summary>
    Public ReadOnly Property Folder As String
        Get
            ' The time is read each time the property is read, so two reads can name different
            ' sub-folders. Dots separate the time parts because colons cannot appear in a Windows
            ' folder name.
            Return If(_stampBox.Checked, Path.Combine(_folderBox.Text, Now.ToString("yyyy-MM-d H.m.s")), _folderBox.Text)
        End Get
    End Property

    Public ReadOnly Property FileName As String
        Get
            Return _fileBox.Text
        End Get
    End Property
End Class
