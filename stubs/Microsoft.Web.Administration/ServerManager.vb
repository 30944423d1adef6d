' Stand-in for Microsoft.Web.Administration.ServerManager (IIS 7): a server is the folder
' <root>\<NAME> holding its applicationHost.config (root: see IISRoot). Only the members that
' ARKIIS calls.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Public NotInheritable Class ServerManager
    Implements IDisposable

    Private Const RpcServerUnavailable As Integer = &H800706BA
    Private ReadOnly _serverName As String
    Private _document As XDocument

    ''' <summary>
    ''' The local machine: the folder named after Environment.MachineName, else "localhost".
    ''' </summary>
    Public Sub New()
        Me.New(If(ServerFolder(Environment.MachineName) IsNot Nothing, Environment.MachineName, "localhost"))
    End Sub

    Private Sub New(ByVal serverName As String)
        _serverName = serverName
    End Sub

    ''' <summary>
    ''' Like IIS, nothing is read until the first use; a server without a folder then throws the
    ''' COMException "RPC server is unavailable" (0x800706BA).
    ''' </summary>
    Public Shared Function OpenRemote(ByVal serverName As String) As ServerManager
        Return New ServerManager(serverName)
    End Function

    Friend ReadOnly Property Document As XDocument
        Get
            If _document Is Nothing Then
                Dim folder As String = ServerFolder(_serverName)
                Dim file As String = If(folder Is Nothing, Nothing, Path.Combine(folder, "applicationHost.config"))
                If file Is Nothing OrElse Not IO.File.Exists(file) Then
                    Throw New COMException("The RPC server is unavailable. (Exception from HRESULT: 0x800706BA)", RpcServerUnavailable)
                End If
                _document = XDocument.Load(file)
            End If
            Return _document
        End Get
    End Property

    Public ReadOnly Property Sites As SiteCollection
        Get
            Return New SiteCollection(Me)
        End Get
    End Property

    ''' <summary>
    ''' The settings that apply at "SiteName[/path]": the global sections with every matching
    ''' &lt;location path="..."&gt; laid over them, outermost first.
    ''' </summary>
    Public Function GetWebConfiguration(ByVal configPath As String) As Configuration
        Return New Configuration(Me, If(configPath, ""))
    End Function

    ''' <summary>
    ''' The global sections of applicationHost.config.
    ''' </summary>
    Public Function GetApplicationHostConfiguration() As Configuration
        Return New Configuration(Me, Nothing)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _document = Nothing
    End Sub

End Class
