' Stand-in for the SHARES_SP COM component (ProgId SHARES_SP.CSPShares, interop SHARES_SPLib) that
' lists the network's domains, servers and shares. Here the network is the IIS stand-in's root
' folder (IISRoot.vb, as the IIS and Scripting stand-ins find it): one domain, each folder in it
' a server, each folder in a server's folder one of its shares (C$, D$, ...).
Imports System.IO
Imports System.Runtime.InteropServices

Public Enum ServerType
    Server = 2
End Enum

<ProgId("SHARES_SP.CSPShares")>
Public Class CSPShares
    Private Shared Function FolderNames(ByVal folder As String) As String()
        If folder Is Nothing OrElse Not Directory.Exists(folder) Then Return New String() {}
        Return Directory.GetDirectories(folder).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(n) n).ToArray()
    End Function

    Public Function GetDomains(ByRef count As Long) As Object
        count = 1
        Return New String() {Environment.UserDomainName}
    End Function

    Public Function GetServers(ByVal domain As String, ByVal type As ServerType, ByRef serverInfo As Object, ByRef servers As Object) As Object
        servers = FolderNames(IISRoot.RootFolder())
        Return servers
    End Function

    Public Function GetShares(ByVal server As String, ByVal level As Integer, ByRef shares As Object) As Object
        shares = FolderNames(IISRoot.ServerFolder(server))
        Return shares
    End Function
End Class

Public Class CSPSharesClass
    Inherits CSPShares
End Class
