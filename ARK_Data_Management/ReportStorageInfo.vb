''' <summary>
''' The reports chosen for a comparison run, with the reference folder and files they come from.
''' </summary>
Public Class ReportStorageInfo
    Public Property AbsoluteReport As String
    Public Property Productname As String
    Public Property ComparedResource As String
    Public Property StoreReport As New List(Of String)
    Public Property ReferenceFolder As New List(Of String)
    Public Property Referencefile As New List(Of String)
End Class
