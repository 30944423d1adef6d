Imports System.IO
Imports Pelvera.ARKIIS.Common

Namespace Dialogs
Friend Class AboutDialog

    ''' <summary>
    ''' InitializeComponent must run before LoadDetails, because LoadDetails writes into the
    ''' designer controls.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        InitializeComponent()
        LoadDetails()

    End Sub

    ''' <summary>
    ''' Builds the dialog as usual, then shows the close button as a bold Start button while the
    ''' evaluation period has not expired.
    ''' </summary>
    Public Sub New(ByVal loadAtStartup As Boolean)
        Me.New()

        If Product.IsEvalPeriodExpired = False Then
            cmdClose.Text = "&Start"
            cmdClose.Font = New Font(Me.Font, FontStyle.Bold)
        End If

    End Sub

    ''' <summary>
    ''' The two helpers touch separate controls, so the order of the calls at the end does not
    ''' affect their output.
    ''' </summary>
    Public Sub LoadDetails()

        Me.Text = "About " & Product.ShortName
        lblProductBanner.Text = Product.FullName & ControlChars.NewLine & _
                                "Version: " & Product.Version

        lblCopyRight.Text = Product.CopyRight & ControlChars.NewLine & _
                            "Email: support@softwarevendor.example   Web: www.softwarevendor.example"
        LoadEvalDetails()
        LoadInstallationData()

    End Sub

    Private Sub LoadEvalDetails()
        Dim licDetail As String = ""
        ' startFont is taken from the license agreement button so that normal text can be restored
        ' after bold segments, and boldFont is derived from it.
        Dim startFont As Font = cmdLicenseAgreement.Font
        Dim boldFont As Font = New Font(startFont, FontStyle.Bold)

        ' Every branch appends through SelectedText at the caret, so clearing first keeps a rerun
        ' from cmdRegister_Click from stacking the new text onto the old.
        txtLicenseInfo.Text = ""

        ' The checks run in this order: a missing license type, then an expired license of any
        ' type except Multi License, then the valid types.
        If Product.LicenseType Is Nothing OrElse Product.LicenseType.Trim = "" Then
            txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
            txtLicenseInfo.SelectedText = "Unable to retrieve license information from the license files." & ControlChars.NewLine & ControlChars.NewLine
            txtLicenseInfo.SelectedText = "Please uninstall and reinstall the application or contact technical support at support@softwarevendor.example with the product name and version for more information."
        ElseIf Product.LicenseType <> "Multi License" And Product.IsEvalPeriodExpired Then

            txtLicenseInfo.Text = ""
            Dim infomsg As String = "Your " & Product.LicenseDisplayName & " has expired."
            ' Each SelectedText assignment inserts at the caret using the SelectionFont and
            ' SelectionColor set just before it, so the style must be set before the text.
            txtLicenseInfo.SelectionFont = boldFont
            txtLicenseInfo.SelectionColor = Color.Red
            txtLicenseInfo.SelectedText = infomsg

            infomsg = ControlChars.NewLine & ControlChars.NewLine & _
                "Please purchase the product to continue using the software by clicking the 'Purchase' button." & _
                ControlChars.NewLine & ControlChars.NewLine
            infomsg &= "Click 'Activate' button to activate the product if you have the valid license."

            ' This resets to the normal font and color; without it the rest of the message would
            ' inherit bold red.
            txtLicenseInfo.SelectionFont = startFont
            txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
            txtLicenseInfo.SelectedText = infomsg


            cmdUpgrade.Text = "&Purchase..."

        Else
            ' Only these three types show the customer name and description. NFR also shows the
            ' day count, so day 5 of 30 reads "You are on day 5 of your 30 day evaluation period."
            ' followed by the details.
            If Product.LicenseType = "Multi License" Or _
            Product.LicenseType = "Single License" Or Product.LicenseType = "NFR License" Then
                If Product.LicenseType = "NFR License" Then

                    txtLicenseInfo.SelectionFont = boldFont
                    txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                    txtLicenseInfo.SelectedText = "You are on day "


                    txtLicenseInfo.SelectionColor = Color.Red
                    txtLicenseInfo.SelectedText = Product.EvalNthDay

                    txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                    txtLicenseInfo.SelectedText = " of your "

                    txtLicenseInfo.SelectionColor = Color.Red
                    txtLicenseInfo.SelectedText = Product.EvalTotalPeriod

                    txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                    txtLicenseInfo.SelectedText = " day evaluation period. " & ControlChars.NewLine & ControlChars.NewLine
                End If

                licDetail = "License Type: " & Product.LicenseDisplayName & ControlChars.NewLine & ControlChars.NewLine & _
                           "This product is licensed to: " & Product.CustomerName & ControlChars.NewLine & ControlChars.NewLine & _
                           Product.LicenseDescription

                ' NFR gets a Purchase caption and Multi and Single get Upgrade, while all three
                ' store the same web address in Tag for the click handler.
                cmdUpgrade.Text = CType(IIf(Product.LicenseType = "NFR License", "&Purchase...", "&Upgrade..."), String)
                cmdUpgrade.Tag = "http://www.softwarevendor.example"
                txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                txtLicenseInfo.SelectedText = licDetail

            ElseIf Product.LicenseType = "Evaluation Copy" Then

                txtLicenseInfo.SelectionFont = boldFont
                txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                txtLicenseInfo.SelectedText = "You are on day "

                txtLicenseInfo.SelectionColor = Color.Red
                txtLicenseInfo.SelectedText = Product.EvalNthDay

                txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                txtLicenseInfo.SelectedText = " of your "

                txtLicenseInfo.SelectionColor = Color.Red
                txtLicenseInfo.SelectedText = Product.EvalTotalPeriod


                txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                txtLicenseInfo.SelectedText = " day evaluation period. " & ControlChars.NewLine & ControlChars.NewLine

                licDetail = "License Type: " & Product.LicenseDisplayName & ControlChars.NewLine & ControlChars.NewLine & _
                            Product.LicenseDescription & " This evaluation version exports / prints only the first 10 records."
                txtLicenseInfo.SelectedText = licDetail
                cmdUpgrade.Text = "&Purchase..."
                cmdUpgrade.Tag = "http://www.softwarevendor.example"

            End If
        End If

        ' Each run of this method also retitles the main window with the application name.
        MainForm.Text = Product.ApplicationName


        ' The button is enabled only while License.txt exists in the program folder.
        Me.cmdLicenseAgreement.Enabled = File.Exists(Path.Combine(Product.GetApplicationProgramFilePath, "License.txt"))

    End Sub

    Private Sub LoadInstallationData()
        ' The program path gets a backslash appended as-is, while the startup path is trimmed
        ' first so exactly one remains; for example, "C:\Data\\" becomes "C:\Data\".
        Me.txtProgramFolderLocation.Text = Product.GetApplicationProgramFilePath & "\"
        Me.txtAppDataLocation.Text = Product.GetApplicationStartupPath.TrimEnd(New Char() {"\"c}) & "\"
    End Sub

    Private Sub cmdLicenseAgreement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLicenseAgreement.Click

        ' The viewer opens modally, with this dialog as its owner.
        Dim licenseDialog As New LicenseViewerDialog
        licenseDialog.LoadLicense()
        licenseDialog.ShowDialog(Me)

    End Sub


    Private Sub cmdRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegister.Click

        ' When CheckEval returns True, the license text is rebuilt so the dialog shows the new
        ' state without being reopened.
        If EvalChecker.CheckEval(True, True) Then
            LoadEvalDetails()
        End If

    End Sub

    Private Sub cmdUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpgrade.Click
        ' If Process.Start throws, xdg-open is tried with the quoted Tag, and a second failure is
        ' swallowed, so the click then does nothing visible.
        Try
            Process.Start(cmdUpgrade.Tag)
        Catch
            Try
                ' Mono has no shell that opens an address: it is handed to xdg-open.
                Process.Start("xdg-open", ControlChars.Quote & cmdUpgrade.Tag & ControlChars.Quote)
            Catch
            End Try
        End Try
    End Sub

End Class
End Namespace
