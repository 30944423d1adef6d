Imports Pelvera.ARKIIS.Common

Partial Public Class SplashScreen
Public Sub LoadDetails()
        Dim Message As String

        ' Message starts empty, so any license type other than the four checked below leaves the
        ' license label blank.
        Message = String.Empty

        lblProductName.Text = Product.FullName
        lblVersion.Text = "Version: " & Product.Version
        lblCopyRight.Text = Product.CopyRight & vbCrLf & Product.Contact

        ' The three licensed types share one layout: a heading, the customer name, the display
        ' name in parentheses, then the description.
        If Product.LicenseType = "Multi License" Or Product.LicenseType = "Single License" Or Product.LicenseType = "NFR License" Then

            Message = "This product is licensed to: "
            Message &= vbCrLf

            Message &= Product.CustomerName
            Message &= vbCrLf

            Message &= "(" & Product.LicenseDisplayName & ")" & vbCrLf

            Message &= Product.LicenseDescription

        ElseIf Product.LicenseType = "Evaluation Copy" Then

            ' Evaluation copies omit the customer name and put the description before the
            ' bracketed display name.
            Message = Product.LicenseDescription & vbCrLf & "(" & Product.LicenseDisplayName & ")"

        End If

        lblLicenseInfo.Text = Message

    End Sub
End Class
