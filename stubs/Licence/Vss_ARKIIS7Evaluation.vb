' Stand-in for the licensing COM component "VssARKIIS7Lic.Vss_ARKIIS7Evaluation" (a sign-in /
' licence service that can't be had here). It always refuses: Evaluation answers Expired (0), the
' evaluation period is expired, and RegisterProduct fails (0). Only the members that the callers
' (006 EvalChecker) use are here.
Imports System.Runtime.InteropServices

<ComVisible(True), ProgId("VssARKIIS7Lic.Vss_ARKIIS7Evaluation")>
Public Class Vss_ARKIIS7Evaluation

    Private Const TotalPeriod As Integer = 30

    Public Property ProductLongName As String
    Public Property ProductShortName As String
    Public Property ProductVersion As String
    Public ReadOnly Property AppPath As String
    Public ReadOnly Property CopyrightString As String
    Public ReadOnly Property ProductTitle As String

    Public Sub SetAppPath(ByVal path As String)
        _AppPath = path
    End Sub

    Public Sub SetCopyrightString(ByVal text As String)
        _CopyrightString = text
    End Sub

    Public Sub SetProductTitle(ByVal title As String)
        _ProductTitle = title
    End Sub

    ''' <summary>Licence state for the product: always 0 (Expired).</summary>
    Public Function Evaluation(ByVal productName As String, ByVal version As String, ByVal hideDialog As Integer) As Integer
        Return 0
    End Function

    ''' <summary>Activation: always fails (0); no key is accepted.</summary>
    Public Function RegisterProduct() As Integer
        Return 0
    End Function

    Public ReadOnly Property IsEvalPeriodExpired As Boolean
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property LicenseType As String
        Get
            Return "Evaluation Copy"
        End Get
    End Property

    Public ReadOnly Property LicenseDisplayName As String
        Get
            Return "Evaluation License"
        End Get
    End Property

    Public ReadOnly Property LicenseDescription As String
        Get
            Return "Evaluation copy of " & ProductLongName & "."
        End Get
    End Property

    Public ReadOnly Property CustomerName As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property GetTotalPeriod As Integer
        Get
            Return TotalPeriod
        End Get
    End Property

    Public ReadOnly Property GetNthDay As Integer
        Get
            Return TotalPeriod + 1
        End Get
    End Property

    Public ReadOnly Property GetNumLicense As Integer
        Get
            Return 0
        End Get
    End Property
End Class
