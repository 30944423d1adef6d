' Holds the server, web site and virtual directory or application settings for a dataCollector in
' private fields, filled in when the object is constructed. Each constructor passes its arguments
' to setwebSiteSetting and then to setVirDirectorySetting. Both of these write the server name and
' the comparison flag from the same arguments. Only the first constructor stores a binding object
' in _section, and the second leaves it Nothing.
Imports System.Data.SqlClient

Partial Public Class dataCollector

    Dim _servername As String = String.Empty
    ''' <summary>
    ''' Holds the binding object from the first constructor and stays Nothing when the second
    ''' constructor is used.
    ''' </summary>
    Dim _section As Object = Nothing
    Dim _webSiteName As String
    Dim _webSiteId As String
    Dim _virDirectoryName As String
    Dim _virDirectoryPath As String
    Dim _isVirDirCollection As Boolean
    Dim _isApplicationCollection As Boolean
    Dim _isComparisonReports As Boolean


    Sub New(ByVal Binding As Object, _
            ByVal servername As String, _
            Optional ByVal webSiteName As String = "", _
            Optional ByVal WebSiteId As String = "", _
            Optional ByVal isVirDirCollection As Boolean = False, _
            Optional ByVal virDirectoryPath As String = "", _
            Optional ByVal virDirectoryName As String = "", _
            Optional ByVal isDotNetCollection As Boolean = False, _
            Optional ByVal isApplicationPoolCollection As Boolean = False, _
            Optional ByVal isApplicationCollection As Boolean = False, _
            Optional ByVal isComparisonReports As Boolean = False)
        setBinding(Binding)
        ' For an application pool collection only the server name is stored, so the site and
        ' virtual directory fields keep their defaults of Nothing or False.
        If Not isApplicationPoolCollection Then
            setwebSiteSetting(servername, webSiteName, WebSiteId, isComparisonReports)
            setVirDirectorySetting(servername, virDirectoryPath, virDirectoryName, isVirDirCollection, isApplicationCollection, isComparisonReports)
        Else
            _servername = servername
        End If
        ' Binding is passed ByVal, so this clears only the local parameter, and _section still
        ' refers to the same object.
        Binding = Nothing
    End Sub

    Sub New(ByVal servername As String, _
            ByVal webSiteName As String, _
            ByVal WebSiteId As String, _
            Optional ByVal isVirDirCollection As Boolean = False, _
            Optional ByVal virDirectoryPath As String = "", _
            Optional ByVal virDirectoryName As String = "", _
            Optional ByVal isDotNetCollection As Boolean = False, _
            Optional ByVal isApplicationCollection As Boolean = False, _
            Optional ByVal isComparisonReports As Boolean = False)

        setwebSiteSetting(servername, webSiteName, WebSiteId, isComparisonReports)
        setVirDirectorySetting(servername, virDirectoryPath, virDirectoryName, isVirDirCollection, isApplicationCollection, isComparisonReports)
    End Sub


    Private Sub setBinding(ByVal Binding As Object)
        _section = Binding
    End Sub

    Private Sub setVirDirectorySetting(ByVal servername As String, _
                                       ByVal virDirectoryPath As String, _
                                       ByVal virDirectoryName As String, _
                                       ByVal isVirDirCollection As Boolean, _
                                       ByVal isApplicationCollection As Boolean, _
                                       ByVal isComparisonReports As Boolean)

        _servername = servername
        _isVirDirCollection = isVirDirCollection
        _isApplicationCollection = isApplicationCollection
        _isComparisonReports = isComparisonReports
        ' Path and name are stored only when one of the two collection flags is True. When both
        ' flags are False they keep their earlier values, which on a new instance are Nothing.
        If isVirDirCollection Then
            _virDirectoryPath = virDirectoryPath
            _virDirectoryName = virDirectoryName
        ElseIf isApplicationCollection Then
            _virDirectoryPath = virDirectoryPath
            _virDirectoryName = virDirectoryName
        End If
    End Sub

    Private Sub setwebSiteSetting(ByVal servername As String, _
                                  ByVal webSiteName As String, _
                                  ByVal WebSiteId As String, _
                                  ByVal isComparisonReports As Boolean)
        ' The constructors call setVirDirectorySetting straight after this, and it writes these
        ' two fields again with the same values.
        _servername = servername
        _webSiteName = webSiteName
        _webSiteId = WebSiteId
        _isComparisonReports = isComparisonReports
    End Sub


End Class
