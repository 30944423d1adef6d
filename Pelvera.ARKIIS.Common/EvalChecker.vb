Imports System.Windows.Forms

Public Class EvalChecker

    ' This function is used to check whether the product is under the evaluation mode or not.
    Public Shared Function CheckEval(Optional ByVal bRegisterProduct As Boolean = False, _
    Optional ByVal bShowEvalDialog As Boolean = True) As Boolean
        ' Starts False, so a missing component or an exception thrown before the decision below
        ' returns False.
        Dim bResult As Boolean = False
        Try
            Dim oEvalObject As Object
            Dim nEvalType As Integer

            oEvalObject = Nothing

            oEvalObject = CreateObject("VssARKIIS7Lic.Vss_ARKIIS7Evaluation")

            If Not oEvalObject Is Nothing Then

                oEvalObject.SetAppPath(Product.GetApplicationStartupPath())

                oEvalObject.ProductLongName = Product.FullName
                oEvalObject.ProductShortName = "ARKIIS7"
                oEvalObject.ProductVersion = Product.Version

                oEvalObject.SetCopyrightString(Product.CopyRight)
                oEvalObject.SetProductTitle(Product.ApplicationName())

                If bRegisterProduct Then
                    nEvalType = CInt(oEvalObject.RegisterProduct)
                    ' A zero from RegisterProduct is replaced by the type already stored in
                    ' Product.EvalType; for example, a stored Full (2) is kept.
                    If nEvalType = 0 Then
                        nEvalType = CInt(Product.EvalType)
                    End If
                Else
                    ' The third argument is 0 when the dialog should be shown and 1 when it should
                    ' be suppressed.
                    nEvalType = CInt(oEvalObject.Evaluation("ARKIIS7", Product.Version, IIf(bShowEvalDialog, 0, 1)))
                End If

                'Retrieves information such as CopyrightString, CustomerName, CustomerContact, LicenseType
                'LicenseDescription, GetNumLicense, GetNthInstall, GetTotalInstall, ExpiryDate etc.
                Product.EvalType = CType(nEvalType, EvalTypeEnum)

                'This property value needs to be retrieved everytime
                'This is a dynamic (runtime) property
                'It must be checked dynamically
                Product.IsEvalPeriodExpired = CBool(oEvalObject.IsEvalPeriodExpired)

                ' Expired gives False. Eval and NFRLicense give True only while the component
                ' reports the period as not expired. Every other value gives True, including
                ' integers that CType turned into unnamed enum values.
                If Product.EvalType = EvalTypeEnum.Expired Then
                    bResult = False
                ElseIf Product.EvalType = EvalTypeEnum.Eval Or Product.EvalType = EvalTypeEnum.NFRLicense Then
                    If Not oEvalObject.IsEvalPeriodExpired Then
                        bResult = True
                    End If
                Else
                    bResult = True
                End If

                Product.LicenseType = CStr(oEvalObject.LicenseType)
                Product.LicenseDescription = CStr(oEvalObject.LicenseDescription)
                Product.LicenseDisplayName = CStr(oEvalObject.LicenseDisplayName)
                Product.CustomerName = CStr(oEvalObject.CustomerName)

                Product.EvalTotalPeriod = CStr(oEvalObject.GetTotalPeriod)
                Product.EvalNthDay = CStr(oEvalObject.GetNthDay)

                Product.EvalMessage = "This is a " & oEvalObject.GetTotalPeriod & "-day evaluation version of " & Product.FullName & "."

                ' For example, day 5 of a 30-day period gives: You are on day '5' of your '30' day
                ' evaluation period.
                Product.EvalDayOnMessage = "You are on day '" & oEvalObject.GetNthDay & "' of your '" & _
                    oEvalObject.GetTotalPeriod & "' day evaluation period."

                Product.LicenseCount = CStr(oEvalObject.GetNumLicense)

                oEvalObject = Nothing

            Else
                MessageBox.Show("Unable to create evaluation component", Product.ApplicationName(), _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch pEX As Exception
            ' Also reached when CreateObject cannot create the component or any late-bound member
            ' throws; fields already copied into Product keep their new values.
            MessageBox.Show("Unable to create evaluation component", Product.ApplicationName(), _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return bResult
    End Function

End Class
