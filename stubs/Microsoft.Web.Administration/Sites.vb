' Stand-in for the site classes of Microsoft.Web.Administration (IIS 7): sites, bindings,
' applications and virtual directories read from <system.applicationHost><sites>, each laid over
' <siteDefaults>, <applicationDefaults> or <virtualDirectoryDefaults>. Only the called members.
Imports System.Globalization
Imports System.Xml.Linq

Public Class ConfigurationElementCollectionBase(Of T)
    Implements IEnumerable(Of T)

    Protected ReadOnly Items As New List(Of T)

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As T
        Get
            Return Items(index)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Return Items.GetEnumerator()
    End Function

    Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.GetEnumerator()
    End Function

    Friend Shared Function Text(ByVal element As XElement, ByVal attributeName As String, ByVal fallback As String) As String
        Dim attribute As XAttribute = ConfigurationElement.FindAttribute(element, attributeName)
        Return If(attribute Is Nothing, fallback, attribute.Value)
    End Function

    Friend Shared Function Layered(ByVal element As XElement, ByVal defaults As XElement) As XElement
        Return If(defaults Is Nothing, element, ConfigurationElement.Merge(element.Name.LocalName, {defaults, element}))
    End Function

End Class

Public NotInheritable Class SiteCollection
    Inherits ConfigurationElementCollectionBase(Of Site)

    Friend Sub New(ByVal manager As ServerManager)
        Dim sites As XElement = manager.Document.Root.Element("system.applicationHost")?.Element("sites")
        If sites Is Nothing Then Return
        For Each site As XElement In sites.Elements("site")
            Items.Add(New Site(manager, Layered(site, ConfigurationElement.DefaultsOf(sites)), sites))
        Next
    End Sub

    ''' <summary>
    ''' Nothing when no site has that name.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal name As String) As Site
        Get
            Return Items.FirstOrDefault(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
        End Get
    End Property

End Class

''' <summary>
''' Runtime state; the stand-in runs the sites that start automatically.
''' </summary>
Public Enum ObjectState
    Starting = 0
    Started = 1
    Stopping = 2
    Stopped = 3
    Unknown = 4
End Enum

Public NotInheritable Class Site

    Private ReadOnly _manager As ServerManager
    Private ReadOnly _element As XElement
    Private ReadOnly _sites As XElement

    Friend Sub New(ByVal manager As ServerManager, ByVal element As XElement, ByVal sites As XElement)
        _manager = manager
        _element = element
        _sites = sites
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return SiteCollection.Text(_element, "name", "")
        End Get
    End Property

    Public ReadOnly Property Id As Long
        Get
            Return CLng(SiteCollection.Text(_element, "id", "0"))
        End Get
    End Property

    Public ReadOnly Property ServerAutoStart As Boolean
        Get
            Return CBool(SiteCollection.Text(_element, "serverAutoStart", "true"))
        End Get
    End Property

    Public ReadOnly Property State As ObjectState
        Get
            ' State follows only the serverAutoStart setting in this stub, so a site that is set
            ' to start automatically always reads as Started and any other always reads as
            ' Stopped; the real Site.State asks the running IIS server for the site's current
            ' state instead.
            Return If(ServerAutoStart, ObjectState.Started, ObjectState.Stopped)
        End Get
    End Property

    Public ReadOnly Property Limits As SiteLimits
        Get
            Return New SiteLimits(If(_element.Element("limits"), New XElement("limits")))
        End Get
    End Property

    Public ReadOnly Property Bindings As BindingCollection
        Get
            Return New BindingCollection(_element.Element("bindings"))
        End Get
    End Property

    Public ReadOnly Property Applications As ApplicationCollection
        Get
            Return New ApplicationCollection(_element, _sites)
        End Get
    End Property

    Public Function GetWebConfiguration() As Configuration
        Return _manager.GetWebConfiguration(Name)
    End Function

End Class

Public NotInheritable Class SiteLimits

    Private ReadOnly _element As XElement

    Friend Sub New(ByVal element As XElement)
        _element = element
    End Sub

    Public ReadOnly Property ConnectionTimeout As TimeSpan
        Get
            Return TimeSpan.Parse(SiteCollection.Text(_element, "connectionTimeout", "00:02:00"), CultureInfo.InvariantCulture)
        End Get
    End Property

    Public ReadOnly Property MaxBandwidth As Long
        Get
            Return CLng(SiteCollection.Text(_element, "maxBandwidth", "4294967295"))
        End Get
    End Property

    Public ReadOnly Property MaxConnections As Long
        Get
            Return CLng(SiteCollection.Text(_element, "maxConnections", "4294967295"))
        End Get
    End Property

End Class

Public NotInheritable Class BindingCollection
    Inherits ConfigurationElementCollectionBase(Of Binding)

    Friend Sub New(ByVal bindings As XElement)
        If bindings Is Nothing Then Return
        For Each binding As XElement In bindings.Elements("binding")
            Items.Add(New Binding(Text(binding, "protocol", ""), Text(binding, "bindingInformation", "")))
        Next
    End Sub

End Class

Public NotInheritable Class Binding

    Public ReadOnly Property Protocol As String
    Public ReadOnly Property BindingInformation As String

    Friend Sub New(ByVal protocol As String, ByVal bindingInformation As String)
        Me.Protocol = protocol
        Me.BindingInformation = bindingInformation
    End Sub

    ''' <summary>
    ''' "[http]*:80:host" for address:port:host bindings, "[net.tcp] 808:*" for the others.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "[" & Protocol & "]" & If(BindingInformation.Split(":"c).Length = 3, "", " ") & BindingInformation
    End Function

End Class

Public NotInheritable Class ApplicationCollection
    Inherits ConfigurationElementCollectionBase(Of Application)

    Friend Sub New(ByVal site As XElement, ByVal sites As XElement)
        For Each application As XElement In site.Elements("application")
            Items.Add(New Application(Layered(application, sites.Element("applicationDefaults")), sites))
        Next
    End Sub

End Class

Public NotInheritable Class Application

    Private ReadOnly _element As XElement
    Private ReadOnly _sites As XElement

    Friend Sub New(ByVal element As XElement, ByVal sites As XElement)
        _element = element
        _sites = sites
    End Sub

    Public ReadOnly Property Path As String
        Get
            Return ApplicationCollection.Text(_element, "path", "/")
        End Get
    End Property

    Public ReadOnly Property ApplicationPoolName As String
        Get
            Return ApplicationCollection.Text(_element, "applicationPool", "")
        End Get
    End Property

    Public ReadOnly Property EnabledProtocols As String
        Get
            Return ApplicationCollection.Text(_element, "enabledProtocols", "http")
        End Get
    End Property

    Public ReadOnly Property VirtualDirectories As VirtualDirectoryCollection
        Get
            Return New VirtualDirectoryCollection(_element, _sites.Element("virtualDirectoryDefaults"))
        End Get
    End Property

End Class

Public NotInheritable Class VirtualDirectoryCollection
    Inherits ConfigurationElementCollectionBase(Of VirtualDirectory)

    Friend Sub New(ByVal application As XElement, ByVal defaults As XElement)
        For Each directory As XElement In application.Elements("virtualDirectory")
            Items.Add(New VirtualDirectory(Layered(directory, defaults)))
        Next
    End Sub

End Class

Public Enum AuthenticationLogonMethod
    Interactive = 0
    Batch = 1
    Network = 2
    ClearText = 3
End Enum

Public NotInheritable Class VirtualDirectory

    Private ReadOnly _element As XElement

    Friend Sub New(ByVal element As XElement)
        _element = element
    End Sub

    Public ReadOnly Property Path As String
        Get
            Return VirtualDirectoryCollection.Text(_element, "path", "/")
        End Get
    End Property

    Public ReadOnly Property PhysicalPath As String
        Get
            Return VirtualDirectoryCollection.Text(_element, "physicalPath", "")
        End Get
    End Property

    Public ReadOnly Property UserName As String
        Get
            Return VirtualDirectoryCollection.Text(_element, "userName", "")
        End Get
    End Property

    Public ReadOnly Property LogonMethod As AuthenticationLogonMethod
        Get
            Return CType([Enum].Parse(GetType(AuthenticationLogonMethod), VirtualDirectoryCollection.Text(_element, "logonMethod", "ClearText"), True), AuthenticationLogonMethod)
        End Get
    End Property

End Class
