' Holds the application's identity and license state as shared fields that any code in the process
' can read and write, and derives display text and the data path from them. InitializeProductInfo
' fills the identity, either from fixed values or from a file's version resource. CheckEval fills
' the license fields later, and ApplicationName reads EvalType, so its suffix depends on whether
' that check has run. The data path is read from the installer's saved-state file beside the
' executable on every call, with a fixed folder under the common application data directory as the
' fallback.
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Collections
Imports System.IO

<Flags()> _
Public Enum EvalTypeEnum
    ''' <summary>
    ''' CheckEval converts the component's integer straight into this enum, so these numbers must
    ''' match the values the component returns.
    ''' </summary>
    Expired = 0
    Eval = 1
    Full = 2
    NFRLicense = 3
    MultiServer = 4
    EnterpriseSBSTechPreview = 5
    EnterpriseTrial = 6
    TerminalServer = 7
    EvaluationEdition = 8
    corporate = 9
End Enum

Public Class Product
    Public Shared name As String
    Public Shared FullName, ShortName As String
    Public Shared Version, DBVersion As String
    Public Shared CopyRight, Contact As String

    ''' <summary>
    ''' Stays at Expired (0) until CheckEval assigns it, so ApplicationName adds no evaluation
    ''' suffix before that check.
    ''' </summary>
    Public Shared EvalType As EvalTypeEnum
    Public Shared IsEvalPeriodExpired As Boolean
    Public Shared LicenseType As String
    Public Shared LicenseDescription As String
    Public Shared LicenseDisplayName As String
    Public Shared LicenseCount As String
    Public Shared CustomerName As String
    Public Shared EvalMessage As String
    Public Shared EvalDayOnMessage As String
    Public Shared EvalNthDay As String
    Public Shared EvalTotalPeriod As String

    ' U should use ApplicationStartupPath as the path to store database files.
    ' If ApplicationStartupPath or database path or company name should be changed, theis the 
    ' only class to be changed.
    Public Shared Function GetApplicationStartupPath() As String
        ' Nothing is cached, so every call opens and deserializes the install-state file again.
        Return RetrieveDataFromInstallState("ProgramData")
    End Function

    Public Shared Function GetApplicationProgramFilePath() As String
        Dim sProgramFilePath As String
        sProgramFilePath = Application.StartupPath
        Return sProgramFilePath
    End Function

    Private Shared Function RetrieveDataFromInstallState(ByVal propertyName As String) As String
        Dim sErrorMsg As String
        Dim sInstallPath As String = String.Empty
        Try
            sErrorMsg = String.Empty 'initialize
            ' This default is returned when the file exists but no saved state holds the property.
            sInstallPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ARKIIS7")

            Dim sInstallStateFileName As String = Path.Combine(Application.StartupPath, "ARKIISInstaller.InstallState")
            If File.Exists(sInstallStateFileName) Then
                Dim fs As FileStream = Nothing
                Dim bPathFound As Boolean = False
                Dim sf As SoapFormatter = Nothing
                Dim objTable As Hashtable = Nothing
                Try
                    ' FileShare.Read lets other readers open this file while it is being
                    ' read.
                    fs = New FileStream(sInstallStateFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                    sf = New SoapFormatter()
                    ' The file must deserialize to a Hashtable; any other content throws, and the
                    ' catch below falls back to the default folder.
                    objTable = CType(sf.Deserialize(fs), Hashtable)

                    If Not objTable Is Nothing And objTable.ContainsKey("_reserved_nestedSavedStates") Then
                        Dim actions As IDictionary() = CType(objTable("_reserved_nestedSavedStates"), IDictionary())
                        If Not actions Is Nothing Then
                            Dim i As IDictionary
                            ' Only the first nested saved state that contains the property is
                            ' used; later states are ignored even if they hold a different value.
                            For Each i In actions
                                If i.Contains(propertyName) Then
                                    sInstallPath = i(propertyName).ToString()
                                    bPathFound = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If

                    If Not bPathFound Then
                        sErrorMsg = String.Format("The INSTALLSTATE file '{0}' does not contain '{1}' information.", sInstallStateFileName, propertyName)
                    End If

                Catch ex As Exception
                    sErrorMsg = ex.Message
                    sInstallPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ARKIIS7")
                Finally
                    ' Runs on success and on failure, so the file handle is released before the
                    ' method returns.
                    If Not fs Is Nothing Then
                        fs.Close()
                        fs = Nothing
                    End If
                    sf = Nothing
                    objTable = Nothing
                End Try
            Else
                sErrorMsg = String.Format("The INSTALLSTATE file '{0}' is not found in the installation folder.", sInstallStateFileName)
                sInstallPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ARKIIS7")
            End If
        Catch ex As Exception
            sErrorMsg = ex.Message
            sInstallPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ARKIIS7")
        End Try
        Return sInstallPath
    End Function
    
''' <summary>
''' Returns the Name and Version of the application. Adds 'Evaluation' if product is in Eval mode.
''' </summary>
''' <returns></returns>
''' <remarks></remarks>
    Public Shared Function ApplicationName() As String
        Dim strEval As String
        ' For example, FullName 'Kit', ShortName 'K', Version '2.1' and EvalType Eval give 'Kit
        ' (K) v2.1 (Evaluation Version)'; any other type leaves a trailing space after the
        ' version.
        strEval = CStr(IIf(EvalType = EvalTypeEnum.Eval Or EvalType = EvalTypeEnum.NFRLicense, "(Evaluation Version)", ""))
        Return FullName & " (" & ShortName & ") v" & Version & " " & strEval
    End Function

    Public Shared Sub InitializeProductInfo()
        name = "ARKIIS"
        ShortName = "ARKIIS"
        FullName = "Admin Report Kit for IIS 7"
        Version = "2.1.0"
        CopyRight = "Copyright © 2008 - 2010 Pelvera Software Systems Pvt Ltd. All rights reserved."
        Contact = "Email: support@pelvera.com   Web: www.pelvera.com"
    End Sub

    Public Shared Sub InitializeProductInfo(ByVal versionInfo As FileVersionInfo)
        ' A Nothing argument leaves every field unchanged, so any earlier values stay in place.
        If Not versionInfo Is Nothing Then
            Product.name = versionInfo.ProductName
            Product.ShortName = "ARKIIS"
            Product.FullName = versionInfo.ProductName
            ' The build part is appended only when it is non-zero: parts 2, 1, 0 give '2.1' and 2,
            ' 1, 3 give '2.1.3'. The private part of the version is never used.
            Product.Version = String.Format("{0}.{1}{2}", versionInfo.ProductMajorPart, versionInfo.ProductMinorPart,
                IIf(Not versionInfo.ProductBuildPart = 0, "." & CStr(versionInfo.ProductBuildPart), ""))
            Product.CopyRight = versionInfo.LegalCopyright
            Product.Contact = "Email: support@pelvera.com   Web: www.pelvera.com"
        End If
    End Sub
End Class
