#Region " Imports "
Imports Pelvera.ARKIIS.Common
Imports System.Runtime.InteropServices
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Reporting
Imports Pelvera.ReportViewer.Manager


#End Region

Partial Public Class Common
    Implements System.IDisposable
    Implements Pelvera.ARKIIS.Common.ICustomReports
    Implements Pelvera.ARKIIS.Common.ISchedule

#Region " Methods "


#Region " Public Methods "

    ''' <summary>
    '''  Enumerate the selected web sites.
    ''' </summary>
    Public Sub EnumSelectedWebSitesforComparisonReports(ByVal reportTabName As String, ByVal commonValue As Dictionary(Of String, String), Optional ByVal isreferenceWebSite As Boolean = False, _
                                                          Optional ByVal isCompareWebSite As Boolean = False, Optional ByVal isWholeIISServer As Boolean = False, Optional ByVal referenceServer As String = "", Optional ByVal compareServer As String = "", Optional ByVal isWebSiteSetting As Boolean = False, Optional ByVal isDotNetSetting As Boolean = False)
        ' Walks the selected sites in commonValue and collects the group of settings named by
        ' reportTabName for each one. Only the dictionary keys are read. Each key is a site name,
        ' optionally prefixed by a server as "server\site" or "\\server\site". With
        ' isWholeIISServer set, every site is collected and exported twice: first for
        ' referenceServer, then for compareServer. Otherwise it is collected once and exported
        ' once after the Select Case. An error on one site is logged and the loop goes on with
        ' the next site. Nothing is rethrown, so the caller cannot tell a failed site from a
        ' finished one.
        Dim nodeName As String = String.Empty
        ' Holds the pieces of one key after it is split on backslashes. Its length follows the
        ' key: "WEB01\Site" gives 2 pieces, and "\\WEB01\Site" gives 4.
        Dim Webarray() As String
        ' Serves as the loop variable of the For Each below. In one iteration it first holds the
        ' raw key. After the split and Trim it holds only the site name, and that name is what
        ' every collector and export receives.
        Dim WebName As String = String.Empty
        ' Stays Nothing until the first key that contains a backslash. If no key in a call
        ' contains one, it is still Nothing when the loop ends.
        Webarray = Nothing
        Try

            ' When the dictionary exists, the count on the next line replaces this 1. If
            ' commonValue is Nothing, the Count call throws first, so SiteCountForSelectedSite is
            ' left at 1 rather than at its earlier value.
            SiteCountForSelectedSite = 1
            ' A Nothing dictionary throws here and lands in the Catch, so it is logged rather than
            ' passed on to the caller.
            SiteCountForSelectedSite = commonValue.Count

            ' With no selected sites, nothing is collected or exported and CountSelectedSite keeps
            ' its earlier value.
            If SiteCountForSelectedSite = 0 Then
                ' On this path SiteCountForSelectedSite holds 0, so the two counters can disagree.
                ' For example, an earlier call with 3 sites leaves CountSelectedSite at 4 next to
                ' a total of 0.
                Exit Sub
            End If

            ' This is the 1-based position of the site being processed and is raised after each
            ' site, also after one that failed. After three sites it reads 4.
            CountSelectedSite = 1

            ' WebName is reassigned inside the loop; the enumerator still supplies the next key,
            ' so no key is skipped or repeated. Keys are unique, but "A\Site" and "B\Site" both
            ' become "Site" and are processed as two separate sites.
            For Each WebName In commonValue.Keys
                ' Cancellation is seen only between sites. A site already started finishes all its
                ' steps before the flag is read again, including both passes in whole-server mode.
                ' Exit Sub still runs the Finally block.
                If IsCancelComparisonReports = True Then
                    ' The counter is raised only after a site finishes. A cancel seen before the
                    ' third site therefore returns with CountSelectedSite at 3, while
                    ' SiteCountForSelectedSite still holds the full total, for example 5.
                    Exit Sub
                End If

                ' All the work for one site, including both passes, sits inside this Try. An
                ' exception in the reference pass skips that site's compare pass and also the
                ' export after the Select Case.
                Try
                ' Splitting on "\" yields the server and the site. "\\WEB01\Default Web Site"
                ' gives "", "", "WEB01" and "Default Web Site", so indexes 2 and 3 are used.
                ' "WEB01\Default Web Site" gives indexes 0 and 1. Parts beyond those are ignored.
                ' A key with a single leading backslash, such as "\Site", has only two parts, so
                ' index 2 throws and the Catch below skips that site only.
                If WebName.Contains("\") Then
                    ' Webarray keeps the last split between sites, but it is only read right after
                    ' a fresh Split.
                    Webarray = Split(WebName, "\")
                    ' Only the first character is tested. A key that starts with a backslash is
                    ' read in the four-piece form. Any other key with a backslash is read in the
                    ' two-piece form, so "WEB01\Site" sets the server to "WEB01".
                    If WebName.StartsWith("\") Then
                        ' A server taken from the key here is overwritten straight away in
                        ' whole-server mode.
                        _serverName = Webarray(2)
                        ' This is taken before Trim, so "\\WEB01\ Site " holds " Site " until the
                        ' Trim below turns it into "Site".
                        WebName = Webarray(3)
                    Else
                        _serverName = Webarray(0)
                        WebName = Webarray(1)
                    End If
                End If
                ' Only the site part is trimmed; the server part is used exactly as split. A key
                ' without a backslash leaves _serverName as set by an earlier key or an earlier
                ' call. Outside whole-server mode, that site is therefore read from that earlier
                ' server.
                WebName = Trim(WebName)
                ' Labels must match reportTabName exactly. An unmatched name collects nothing, yet
                ' the export below still runs when the run is not a whole-server comparison.
                Select Case reportTabName

                    ' General and ApplicationPool are the only labels that reach
                    ' CollectWebSitesGeneralData. Every other label calls a collector of its own,
                    ' with the site name as its only argument.
                    Case "General"
                        ' In whole-server mode the server part of the key is discarded.
                        ' _serverName is set from referenceServer and then from compareServer, so
                        ' the same site name is read on both servers. Each pass sets the server,
                        ' the reference and compare flags and the database path before it collects
                        ' and exports, and the reference pass always runs first. Every case below
                        ' repeats this order.
                        If isWholeIISServer = True Then
                            ' referenceServer defaults to "". A whole-server call that omits it
                            ' sets _serverName to an empty string for the reference pass, and an
                            ' omitted compareServer does the same for the compare pass.
                            _serverName = referenceServer
                            ' isreferenceWebSite and isCompareWebSite are ByVal, so these
                            ' assignments change only local copies. The caller's values are lost
                            ' for the rest of the loop. After any whole-server pass they stay at
                            ' False and True for later sites and for the export after the Select
                            ' Case.
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            ' The two Boolean arguments mirror the flags set just above: True,
                            ' False for the reference pass, and False, True for the compare pass.
                            setMDBPath(_MDBName, True, False)
                            ' In both passes the collector runs only after setMDBPath has been
                            ' called with that pass's values, and the export runs only after the
                            ' collector.
                            CollectWebSitesGeneralData(WebName, True)
                            ' The fifth and sixth arguments stay True and False in both passes.
                            ' Only the flags and the server passed alongside them change between
                            ' passes.
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            ' After the compare pass, _serverName stays at compareServer for later
                            ' sites and after this method returns.
                            _serverName = compareServer
                            ' The compare pass starts only after the reference export has
                            ' returned. The reference data is therefore collected and exported
                            ' before _serverName is switched to compareServer.
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            ' setMDBPath receives the literals False and True, not the flag
                            ' variables. The two agree only because these literals are written to
                            ' match the flags set on the lines above, and every case repeats them.
                            setMDBPath(_MDBName, False, True)
                            CollectWebSitesGeneralData(WebName, True)
                            ' When this returns, the site's whole-server work is done. Each site
                            ' in this branch costs two setMDBPath calls, two collections and two
                            ' exports, so three selected sites give six of each.
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)

                        Else
                            ' This branch collects only. The export happens once after the Select
                            ' Case, using the server taken from the key.
                            CollectWebSitesGeneralData(WebName, True)
                        End If
                    ' CollectASPData, like every collector other than CollectWebSitesGeneralData,
                    ' receives only the site name. No server is passed to it as an argument; the
                    ' only server value set before the call is the _serverName field.
                    Case "ASP"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectASPData(WebName)
                            ' The export receives the trimmed site name, not the key, together
                            ' with _serverName. In this pass "\\WEB01\Site" is therefore exported
                            ' as "Site" with referenceServer, not with "WEB01".
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            ' This line is reached only if the reference collect and export both
                            ' returned normally. If either throws, the site is abandoned with
                            ' _serverName at referenceServer and the flags at True and False.
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectASPData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)

                        Else
                            ' The non-whole-server branches call setMDBPath nowhere. Collection
                            ' here comes after whatever setMDBPath call came last, which after an
                            ' earlier whole-server run was the compare pass's False, True.
                            CollectASPData(WebName)
                        End If

                    ' Each label is a separate exact string. VB runs only the first matching Case
                    ' and never falls through, so the order of these cases has no effect on which
                    ' collector runs.
                    Case "Authentication"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectAuthenticationData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectAuthenticationData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else
                            CollectAuthenticationData(WebName)
                        End If
                    ' reportTabName and isWholeIISServer do not change during one call. Every site
                    ' of the call therefore takes the same case and the same branch; the test is
                    ' only evaluated again, never decided differently, from site to site.
                    Case "CGI"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectCGIData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectCGIData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else
                            CollectCGIData(WebName)
                        End If

                    ' If CollectCompressionData throws in the reference pass, the reference export
                    ' is skipped as well. For that site, the data of neither server is exported.
                    Case "Compression"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectCompressionData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectCompressionData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else
                            CollectCompressionData(WebName)
                        End If

                    ' Both flags are written at the start of each pass. The False and True left by
                    ' the previous site's compare pass therefore never reach this site's reference
                    ' pass.
                    Case "Default Documents"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectDefaultDocumentData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectDefaultDocumentData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else
                            CollectDefaultDocumentData(WebName)
                        End If

                    ' isWebSiteSetting and isDotNetSetting are never assigned in this method.
                    ' Every export of one call forwards the caller's values, whichever case runs.
                    Case "Directory Browsing"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectDirectoryBrowsingData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectDirectoryBrowsingData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else
                            CollectDirectoryBrowsingData(WebName)
                        End If
                    ' _topSelectedTabName and _bottomSelectedTabName are fields that this method
                    ' reads but never writes. Every export in one call therefore receives the same
                    ' pair, in both passes and after the Select Case.
                    Case "Error Page"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectErrorPageData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectErrorPageData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectErrorPageData(WebName)
                        End If
                    ' In each pass the server argument of the export equals one of the two servers
                    ' forwarded after it: referenceServer in the first export and compareServer in
                    ' the second.
                    Case "Failed Request Tracing"

                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectFRTracingData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectFRTracingData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectFRTracingData(WebName)
                        End If

                    ' If referenceServer and compareServer are the same string, both passes set
                    ' _serverName to the same value. The site is still collected and exported
                    ' twice.
                    Case "Handler Mappings"

                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectHandlerMappingData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectHandlerMappingData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectHandlerMappingData(WebName)
                        End If
                    ' Only the label text is matched, and the collector's own name plays no part
                    ' in it. Renaming a tab therefore means changing this label, not the call
                    ' below it.
                    Case "HTTP Response Headers"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectHTTPHeadersData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectHTTPHeadersData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectHTTPHeadersData(WebName)
                        End If
                    ' isWholeIISServer is never reassigned. Every export of the call, in this
                    ' branch or after the Select Case, receives the value the caller passed.
                    Case "ISAPI Filters"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectISAPIFiltersData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectISAPIFiltersData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectISAPIFiltersData(WebName)
                        End If

                    Case "MIME Types"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectMIMETypeData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectMIMETypeData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectMIMETypeData(WebName)
                        End If
                    ' With isWholeIISServer True and _isWholeIISServerComparison False, each site
                    ' is exported three times. The exports are the reference pass, the compare
                    ' pass, and one more after the Select Case with compareServer and the flags
                    ' False, True.
                    Case "Modules"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectModuleData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectModuleData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectModuleData(WebName)
                        End If
                    ' With isWholeIISServer False and _isWholeIISServerComparison True, the else
                    ' branch collects the site but no export runs for it anywhere in this method.
                    Case "Output Caching"

                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectOutputCachingData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectOutputCachingData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectOutputCachingData(WebName)
                        End If

                    ' This label is written as one word, so "Application Pool" with a space
                    ' reaches no case. The same holds for WebSiteSize below.
                    Case "ApplicationPool"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            ' Application pool data uses the same collector as General; only the
                            ' second argument differs, False here and True there.
                            CollectWebSitesGeneralData(WebName, False)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectWebSitesGeneralData(WebName, False)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)

                        Else
                            CollectWebSitesGeneralData(WebName, False)
                        End If
                    ' Across all cases only the collector call differs; the setMDBPath and export
                    ' arguments are identical everywhere. A change to one export line must be
                    ' repeated in every case and in the export after the Select Case.
                    Case "WebSiteSize"

                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectWebSiteSize(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectWebSiteSize(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectWebSiteSize(WebName)
                        End If
                    ' A key whose site part is empty, such as "WEB01\", trims to "". That empty
                    ' name is still passed to the collector and the export, because no step here
                    ' tests for it.
                    Case "Compilation"

                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectCompilationData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectCompilationData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectCompilationData(WebName)
                        End If

                    Case "Globalization"

                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectGlobalizationData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectGlobalizationData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectGlobalizationData(WebName)
                        End If

                    Case "Profile"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectProfileData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectProfileData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectProfileData(WebName)
                        End If

                    Case "Trust Levels"
                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectTrustData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectTrustData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectTrustData(WebName)
                        End If

                    ' Unlike the next label, this one has no trailing space, so "Application
                    ' Settings" matches exactly as typed.
                    Case "Application Settings"

                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectApplicationSettingData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectApplicationSettingData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else
                            CollectApplicationSettingData(WebName)
                        End If

                    ' This label ends in a space, so reportTabName must end in one too or no case
                    ' matches.
                    Case "Connection Strings "

                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectConnectionStringsData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectConnectionStringsData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else
                            CollectConnectionStringsData(WebName)
                        End If
                    Case "Machine Key"

                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectMachineKeyData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectMachineKeyData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectMachineKeyData(WebName)
                        End If


                    Case "Pages and Controls"

                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectPagesData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectPagesData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectPagesData(WebName)
                        End If
                    Case "Providers"

                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectProviderData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectProviderData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectProviderData(WebName)
                        End If
                    ' This is the last case, and there is no Case Else. An unmatched reportTabName
                    ' leaves the Select Case without any call and goes straight to the export
                    ' test.
                    Case "Session State"

                        If isWholeIISServer = True Then
                            _serverName = referenceServer
                            isreferenceWebSite = True
                            isCompareWebSite = False
                            setMDBPath(_MDBName, True, False)
                            CollectSessionStateData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                            _serverName = compareServer
                            isreferenceWebSite = False
                            isCompareWebSite = True
                            setMDBPath(_MDBName, False, True)
                            CollectSessionStateData(WebName)
                            ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                        Else

                            CollectSessionStateData(WebName)
                        End If
                End Select

                ' This tests the _isWholeIISServerComparison field, not the isWholeIISServer
                ' parameter that picks the branches above. When the field is False, this export
                ' runs once per site with whatever server and flags are current. It runs whether
                ' or not a case matched. If the parameter was True, those current values are the
                ' ones left by the compare pass.
                If _isWholeIISServerComparison = False Then
                    ' When isWholeIISServer is False, the flags here are the caller's own. For
                    ' example, True and False with the key "WEB01\Site" export "Site" with server
                    ' "WEB01" and the reference flag set. referenceServer and compareServer are
                    ' forwarded even then, as "" when omitted.
                    ExportDataforWebSitesorVirDir(isreferenceWebSite, isCompareWebSite, _topSelectedTabName, _bottomSelectedTabName, True, False, isWebSiteSetting, isDotNetSetting, WebName, _serverName, isWholeIISServer, referenceServer, compareServer)
                End If
                Catch siteEx As Exception
                    ' The handler only logs. The next site starts with _serverName and the flags
                    ' as the failed step left them, for example compareServer with False, True if
                    ' the compare pass's setMDBPath threw.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, siteEx.Message)
                End Try
                ' A failed site is counted too; only a cancel leaves the loop before this line.
                CountSelectedSite = CountSelectedSite + 1

            Next

        Catch ex As Exception
            ' Only a failure outside the loop, such as a Nothing dictionary, ends here. Here and
            ' per site, only the message is logged, under "Common" and this method's name,
            ' without the stack trace.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' Runs on every exit, including the cancel and empty-dictionary Exit Sub paths.
            Webarray = Nothing
        End Try

    End Sub
#End Region


#End Region


End Class
