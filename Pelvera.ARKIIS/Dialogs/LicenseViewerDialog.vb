' Shows a text file from the application's program folder in a dialog captioned as a license or a
' readme. The caller first calls LoadLicense or LoadReadme, which set the caption and the shared
' fileName field. The file is then read on the first activation; on Mono, OnShown forces that
' activation when the dialog is not the active form. A missing or unreadable file is reported in a
' message box, and DialogResult is set to OK, which ends a modal dialog.
Imports System.IO
Imports Pelvera.ARKIIS.Common

Namespace Dialogs
Public Class LicenseViewerDialog

    Private fileName As String

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' A Static local in an instance method lives per instance, so the file loads only once per
        ' dialog; later activations just refresh and focus it.
        Static formShown As Boolean = False

        Try
            Me.Refresh()
            Me.Select()

            If Not formShown Then
                formShown = True

                ' If neither loader ran, fileName is Nothing and Path.Combine throws, which is
                ' reported by the Catch below.
                LoadFile(fileName)
            End If
        Catch ex As Exception
            MessageBox.Show("Unable to show license agreement file '" + fileName + "'." + ControlChars.CrLf + ControlChars.CrLf + "The following error occurred while loading license file:" + ControlChars.CrLf + ex.Message, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            DialogResult = Windows.Forms.DialogResult.OK
        Finally
            ' Finally keeps the base Activated event raised even when loading fails.
            MyBase.OnActivated(e)
        End Try
    End Sub

    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        ' Mono raises Activated only through a window manager, and xvfb-run has none: a dialog that
        ' is not the active form when it is shown gets its Activated here, before Shown as on Windows.
        If Not Object.ReferenceEquals(Form.ActiveForm, Me) Then OnActivated(System.EventArgs.Empty)
        MyBase.OnShown(e)
    End Sub

    Friend Sub LoadLicense()
        Text = "License Agreement"

        txtContent.BackColor = Color.White

        fileName = "License.txt"
    End Sub

    Friend Sub LoadReadme()
        Text = Product.ShortName + " v" + Product.Version + " Readme"

        fileName = "Readme.txt"
    End Sub

    Private Sub LoadFile(ByVal fileName As String)
        If File.Exists(System.IO.Path.Combine(Product.GetApplicationProgramFilePath(), fileName)) Then
            Dim fs As FileStream = File.OpenRead(System.IO.Path.Combine(Product.GetApplicationProgramFilePath(), fileName))
            Dim sr As New StreamReader(fs)
            Dim contents As String

            contents = sr.ReadToEnd()

            txtContent.Text = contents

            ' Puts the caret at the start so the text opens at its top.
            txtContent.SelectionStart = 0

            sr.Close()
            fs.Close()
        Else
            MessageBox.Show("Unable to show license agreement as license file '" + fileName + "' is not found in the specified location.", Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
End Namespace
