' Stand-in for the configuration classes of Microsoft.Web.Administration (IIS 7): sections,
' elements and collections read from applicationHost.config, with <location path="..."> sections
' laid over the global ones. There is no schema: an attribute that the file doesn't set reads
' as Nothing, and the few enumerations and flags that ARKIIS decodes as numbers are listed here.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Xml.Linq

Public NotInheritable Class Configuration

    Private ReadOnly _manager As ServerManager
    Private ReadOnly _configPath As String

    ''' <summary>
    ''' configPath Nothing: the global level only.
    ''' </summary>
    Friend Sub New(ByVal manager As ServerManager, ByVal configPath As String)
        _manager = manager
        _configPath = If(configPath Is Nothing, Nothing, configPath.Trim().Trim("/"c))
    End Sub

    Public Function GetSection(ByVal sectionPath As String) As ConfigurationSection
        Dim root As XElement = _manager.Document.Root
        Dim scopes As New List(Of XElement) From {root}
        Dim locations = From location In root.Elements("location")
                        Let locationPath = CStr(location.Attribute("path")).Trim().Trim("/"c).Trim("."c)
                        Where AppliesTo(locationPath)
                        Order By locationPath.Length
                        Select location
        scopes.AddRange(locations)
        Dim levels As New List(Of XElement)
        For Each scope As XElement In scopes
            Dim element As XElement = scope
            For Each name As String In sectionPath.Split("/"c)
                element = If(element Is Nothing, Nothing, element.Element(name))
            Next
            If element IsNot Nothing Then levels.Add(element)
        Next
        Return New ConfigurationSection(ConfigurationElement.Merge(sectionPath.Split("/"c).Last(), levels))
    End Function

    Private Function AppliesTo(ByVal locationPath As String) As Boolean
        If locationPath.Length = 0 Then Return True
        If _configPath Is Nothing Then Return False
        Return String.Equals(_configPath, locationPath, StringComparison.OrdinalIgnoreCase) OrElse
               _configPath.StartsWith(locationPath & "/", StringComparison.OrdinalIgnoreCase)
    End Function

End Class

Public Class ConfigurationElement

    ''' <summary>
    ''' Tags of collection entries (and of the sites' own lists); every other child is a child
    ''' element.
    ''' </summary>
    Private Shared ReadOnly ItemTags As String() = {"add", "error", "mimeMap", "filter", "group", "site", "application", "virtualDirectory", "binding"}

    Friend ReadOnly Element As XElement

    Friend Sub New(ByVal element As XElement)
        Me.Element = element
    End Sub

    Public ReadOnly Property ElementTagName As String
        Get
            Return Element.Name.LocalName
        End Get
    End Property

    ''' <summary>
    ''' The value typed as IIS gives it: an enumeration or flags as its number, true/false as
    ''' Boolean, a whole number as Long, [d.]hh:mm:ss as TimeSpan, anything else as text.
    ''' </summary>
    Public Function GetAttributeValue(ByVal attributeName As String) As Object
        Dim attribute As XAttribute = FindAttribute(Element, attributeName)
        If attribute Is Nothing Then Return Nothing
        Dim raw As String = attribute.Value
        Dim number As Long
        If AttributeText.EnumValue(attributeName, raw, number) Then Return CInt(number)
        Dim flag As Boolean
        If Boolean.TryParse(raw, flag) Then Return flag
        If Regex.IsMatch(raw, "^-?\d+$") AndAlso Long.TryParse(raw, NumberStyles.Integer, CultureInfo.InvariantCulture, number) Then Return number
        If Regex.IsMatch(raw, "^\d+(\.\d+)?:\d\d:\d\d(\.\d+)?$") Then Return TimeSpan.Parse(raw, CultureInfo.InvariantCulture)
        Return raw
    End Function

    ''' <summary>
    ''' The attributes as text (enumerations and flags as their numbers), names without regard
    ''' to case.
    ''' </summary>
    Public ReadOnly Property RawAttributes As RawAttributeCollection
        Get
            Return New RawAttributeCollection(Element)
        End Get
    End Property

    ''' <summary>
    ''' An element that the configuration doesn't hold is an empty one.
    ''' </summary>
    Public Function GetChildElement(ByVal elementName As String) As ConfigurationElement
        Dim child As XElement = Element.Elements().FirstOrDefault(Function(e) IsNamed(e.Name, elementName))
        Return New ConfigurationElement(If(child, New XElement(elementName)))
    End Function

    Public Function GetCollection() As ConfigurationElementCollection
        Return New ConfigurationElementCollection(Element)
    End Function

    Friend Shared Function IsNamed(ByVal name As XName, ByVal wanted As String) As Boolean
        Return String.Equals(name.LocalName, wanted, StringComparison.OrdinalIgnoreCase)
    End Function

    Friend Shared Function FindAttribute(ByVal element As XElement, ByVal attributeName As String) As XAttribute
        Return element.Attributes().FirstOrDefault(Function(a) IsNamed(a.Name, attributeName))
    End Function

    Friend Shared Function IsItem(ByVal element As XElement) As Boolean
        Return ItemTags.Contains(element.Name.LocalName)
    End Function

    ''' <summary>
    ''' Folds the levels of one element, outermost first, into one: attributes of a later level
    ''' win, child elements fold by name, collection entries add up, &lt;remove&gt; drops the
    ''' entries whose attributes match its own and &lt;clear&gt; drops all inherited ones.
    ''' </summary>
    Friend Shared Function Merge(ByVal tagName As String, ByVal levels As IEnumerable(Of XElement)) As XElement
        Dim result As New XElement(tagName)
        For Each level As XElement In levels
            MergeInto(result, level)
        Next
        Return result
    End Function

    Private Shared Sub MergeInto(ByVal target As XElement, ByVal source As XElement)
        For Each attribute As XAttribute In source.Attributes()
            target.SetAttributeValue(attribute.Name, attribute.Value)
        Next
        For Each child As XElement In source.Elements()
            Select Case child.Name.LocalName
                Case "clear"
                    target.Elements().Where(AddressOf IsItem).Remove()
                Case "remove"
                    Dim removed As XElement = child
                    target.Elements().Where(Function(e) IsItem(e) AndAlso removed.Attributes().All(
                        Function(a) String.Equals(CStr(e.Attribute(a.Name)), a.Value, StringComparison.OrdinalIgnoreCase))).Remove()
                Case Else
                    If IsItem(child) Then
                        target.Add(New XElement(child))
                    Else
                        Dim existing As XElement = target.Element(child.Name)
                        If existing Is Nothing Then
                            existing = New XElement(child.Name)
                            target.Add(existing)
                        End If
                        MergeInto(existing, child)
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The defaults that IIS keeps beside a collection: &lt;applicationPoolDefaults&gt; for
    ''' &lt;applicationPools&gt;, &lt;siteDefaults&gt; for &lt;sites&gt;.
    ''' </summary>
    Friend Shared Function DefaultsOf(ByVal collection As XElement) As XElement
        Return collection.Element(collection.Name.LocalName.TrimEnd("s"c) & "Defaults")
    End Function

End Class

Public NotInheritable Class ConfigurationSection
    Inherits ConfigurationElement

    Friend Sub New(ByVal element As XElement)
        MyBase.New(element)
    End Sub

End Class

Public NotInheritable Class ConfigurationElementCollection
    Inherits ConfigurationElement
    Implements IEnumerable(Of ConfigurationElement)

    Private ReadOnly _items As List(Of ConfigurationElement)

    ''' <summary>
    ''' Each entry is laid over the collection's defaults element, where there is one.
    ''' </summary>
    Friend Sub New(ByVal element As XElement)
        MyBase.New(element)
        Dim defaults As XElement = DefaultsOf(element)
        _items = (From item In element.Elements() Where IsItem(item)
                  Select New ConfigurationElement(If(defaults Is Nothing, item, Merge(item.Name.LocalName, {defaults, item})))).ToList()
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return _items.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As ConfigurationElement
        Get
            Return _items(index)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator(Of ConfigurationElement) Implements IEnumerable(Of ConfigurationElement).GetEnumerator
        Return _items.GetEnumerator()
    End Function

    Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _items.GetEnumerator()
    End Function

End Class

Public NotInheritable Class RawAttributeCollection

    Private ReadOnly _element As XElement

    Friend Sub New(ByVal element As XElement)
        _element = element
    End Sub

    ''' <summary>
    ''' Nothing for an attribute that the configuration doesn't set.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal attributeName As String) As String
        Get
            Dim attribute As XAttribute = ConfigurationElement.FindAttribute(_element, attributeName)
            If attribute Is Nothing Then Return Nothing
            Dim number As Long
            If AttributeText.EnumValue(attributeName, attribute.Value, number) Then Return number.ToString(CultureInfo.InvariantCulture)
            Return attribute.Value
        End Get
    End Property

End Class

''' <summary>
''' The numbers of the enumeration and flags attributes that ARKIIS decodes, as its collectors
''' read them.
''' </summary>
Friend Module AttributeText

    Private ReadOnly Enumerations As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"logonMethod", "Interactive=0,Batch=1,Network=2,ClearText=3"},
        {"cookieless", "UseUri=0,UseCookies=1,AutoDetect=2,UseDeviceProfile=3,true=0,false=1"},
        {"protection", "All=0,None=1,Encryption=2,Validation=3"},
        {"resourceType", "File=0,Directory=1,Either=2,Unspecified=3"},
        {"requireAccess", "None=0,Read=1,Write=2,Script=3,Execute=4"},
        {"errorMode", "DetailedLocalOnly=0,Custom=1,Detailed=2"},
        {"existingResponse", "Auto=0,Replace=1,PassThrough=2"},
        {"defaultResponseMode", "File=0,ExecuteURL=1,Redirect=2"},
        {"responseMode", "File=0,ExecuteURL=1,Redirect=2"},
        {"policy", "DontCache=0,CacheUntilChange=1,CacheForTimePeriod=2,DisableCache=3"},
        {"kernelCachePolicy", "DontCache=0,CacheUntilChange=1,CacheForTimePeriod=2,DisableCache=3"},
        {"location", "Any=0,Client=1,Downstream=2,Server=3,None=4,ServerAndClient=5"},
        {"verbosity", "General=0,Ignore=0,CriticalError=1,Error=2,Warning=3,Information=4,Verbose=5"},
        {"cacheControlMode", "NoControl=0,DisableCache=1,UseMaxAge=2,UseExpires=3"},
        {"mode", "Off=0,InProc=1,StateServer=2,SQLServer=3,Custom=4"},
        {"validation", "MD5=0,SHA1=1,3DES=2,AES=3"},
        {"compilationMode", "Auto=0,Never=1,Always=2"},
        {"enableSessionState", "false=0,ReadOnly=1,true=2"},
        {"managedPipelineMode", "Integrated=0,Classic=1"},
        {"action", "NoAction=0,KillW3wp=1"},
        {"identityType", "LocalSystem=0,LocalService=1,NetworkService=2,SpecificUser=3,ApplicationPoolIdentity=4"},
        {"loadBalancerCapabilities", "TcpLevel=1,HttpLevel=2"},
        {"showFlags", "None=0,Date=2,Time=4,Size=8,Extension=16,LongDate=32"},
        {"logEventOnRecycle", "Time=1,Requests=2,Schedule=4,Memory=8,IsapiUnhealthy=16,OnDemand=32,ConfigChange=64,PrivateMemory=128"},
        {"appServiceFlags", "None=0,EnableTracker=1,EnableSxS=2,UsePartition=4"},
        {"accessPolicy", "None=0,Read=1,Write=2,Execute=4,Source=16,Script=512,NoRemoteWrite=1024,NoRemoteRead=4096,NoRemoteExecute=8192,NoRemoteScript=16384"}}

    ''' <summary>
    ''' True with the number when the attribute is one of the list and every name in the value
    ''' (flags: separated by commas, added up) is known.
    ''' </summary>
    Friend Function EnumValue(ByVal attributeName As String, ByVal text As String, ByRef number As Long) As Boolean
        Dim names As String = Nothing
        If Not Enumerations.TryGetValue(attributeName, names) Then Return False
        Dim values = names.Split(","c).Select(Function(pair) pair.Split("="c)).ToDictionary(Function(pair) pair(0), Function(pair) CLng(pair(1)), StringComparer.OrdinalIgnoreCase)
        number = 0
        For Each part As String In text.Split(","c)
            Dim value As Long
            If Not values.TryGetValue(part.Trim(), value) Then Return False
            number = number Or value
        Next
        Return True
    End Function

End Module
