Imports System.Data
Imports System.IO
Imports Microsoft.Web.Administration
Imports System.Collections.Generic
Imports System.Security.AccessControl

Imports Pelvera.Office.Application
Imports Pelvera.Office.Application.Logging

Imports Pelvera.ReportObject
Imports Pelvera.ReportObject.ReportExport
Imports Pelvera.ReportObject.ReportExport.Export
Imports Pelvera.ReportObject.ReportExport.Interfaces
Imports System.Reflection

Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.Reporting

Partial Public Class Common
    Implements ISchedule, ICustomReports, IDisposable

#Region "Virtual Directories"


    'Section: VirtualDirectories()
    'SectionPurpose: Enumerate the selected Virtual Directories from both servers (reference and compare).


    Public Sub EnumSelectedVirtualDirectoriesforComparisonReports(ByVal reportTabName As String, ByVal commonValue As Dictionary(Of String, String), Optional ByVal isreferenceVirDir As Boolean = False, Optional ByVal isCompareVirDir As Boolean = False, Optional ByVal isWholeIISServer As Boolean = False, Optional ByVal referenceServer As String = "", Optional ByVal compareServer As String = "", Optional ByVal isWebSiteSetting As Boolean = False, Optional ByVal isDotNetSetting As Boolean = False)
        ' Walks every key of commonValue and takes a server name from the key. It builds the
        ' virtual-directory path and runs the collector chosen by reportTabName. With
        ' isWholeIISServer set, each matched tab runs two passes per key, reference first and
        ' then compare, and each pass is followed by its own export. Without it, one collect
        ' runs per key, and the single export after the Select runs only when
        ' _isWholeIISServerComparison is False. A Nothing commonValue makes the For Each
        ' throw, and the Catch logs it. An empty commonValue does nothing.
        Dim dsCollection As New DataSet()
        Dim adapter As OleDb.OleDbDataAdapter
        Dim clsDatabase As New DataBase
        Dim strFilter As String = String.Empty
        ' Reassigned by each key that contains a backslash. It is read only to pick the server
        ' segment, index 2 or index 0, and no other element is used by this method.
        Dim strStartTag() As String = Nothing
        ' Path passed as the second argument to every collector. It is built by the strip, strip,
        ' slash-replace sequence below, in that order, and then trimmed.
        Dim strValueEx As String = String.Empty
        ' Serves as the For Each variable. After an Exit For it still names the key at which
        ' cancellation was seen, and after a normal finish it holds the last key visited.
        Dim strKey As String = String.Empty
        ' Dictionary value of the current key. It becomes the first argument to every collector
        ' only after the Trim further down.
        Dim strValue As String = String.Empty
        Dim temprowcount As Integer = 0
        ' Navigation key for ExportDataforWebSitesorVirDir. It is rebuilt from strKey right before
        ' every export call, so no export receives a value computed for a different key.
        Dim navigateToKeyValue As String = String.Empty
        ' The whole loop sits inside one Try, and each key has its own Try inside it. An
        ' exception from key parsing, a collector or an export ends the work on that key only,
        ' and the loop moves on to the next key. Inside a whole-server
        ' branch, a failure in the reference pass also skips the compare pass for that key.
        ' The error is only logged, and the caller gets no indication that a key failed.
        Try
            ' Keys are visited in whatever order the dictionary enumerates them. Because values
            ' carry over to keys without a backslash, that order decides which server and path
            ' such a key inherits.
            For Each strKey In commonValue.Keys
                ' The Exit For sits inside this Try, so leaving the loop on cancellation goes
                ' through no Catch. Only thrown exceptions reach keyEx.
                Try
                ' Cancellation is checked once per key, before any work on it. A key already
                ' being processed finishes both of its passes and exports. Exit For skips the
                ' current key entirely, including the export after the Select, and every key
                ' after it.
                If IsCancelComparisonReports Then
                    ' Control moves on to the outer Finally. Keys already exported stay exported,
                    ' and nothing records which keys were skipped.
                    Exit For
                Else
                    ' Only keys containing a backslash refresh _serverName, strValue and
                    ' strValueEx. A key without one reaches the Select with the values set by
                    ' the previous key. On the first key these are the String.Empty values
                    ' both strings start with.
                    If strKey.Contains("\") Then
                        ' The VB Split function keeps empty pieces between repeated delimiters.
                        ' "SRV1\\app" gives {"SRV1", "", "app"}, and a key of just "\\" gives
                        ' three empty strings, which sets _serverName to "" without raising an
                        ' error.
                        strStartTag = Split(strKey, "\")
                        ' A leading backslash means the "\\server\..." form. Split yields two
                        ' empty elements first, so the server is at index 2. Example:
                        ' "\\SRV1\Default Web Site\app" splits to {"", "", "SRV1", "Default
                        ' Web Site", "app"}. A key with fewer than three parts, such as "\x"
                        ' giving {"", "x"}, makes index 2 throw and skips that key through
                        ' the Catch.
                        If strKey.StartsWith("\") Then
                            ' _serverName is a class field, so the value parsed here outlives
                            ' this call and is what the single-pass export receives.
                            _serverName = strStartTag(2)
                        Else
                            ' Without a leading backslash the server is the first segment:
                            ' "SRV1\Default Web Site\app" gives "SRV1". In whole-server mode
                            ' this value is replaced by referenceServer or compareServer
                            ' before anything uses it.
                            _serverName = strStartTag(0)
                        End If
                        ' The dictionary value belonging to the key is passed unchanged, apart
                        ' from trimming, as the first argument to every collector.
                        strValue = commonValue.Item(strKey)
                        ' The False flag here and the True flag used for navigateToKeyValue
                        ' give two different forms of the same key. This one feeds the
                        ' collectors, and the other feeds ExportDataforWebSitesorVirDir.
                        strValueEx = StripStartforVirDir(strKey, False)
                        ' StripStartTags works on the backslash form of the path, because the
                        ' slash replacement on the next line comes after it. It receives whatever
                        ' StripStartforVirDir(strKey, False) left.
                        strValueEx = StripStartTags(strValueEx)
                        ' Collectors receive the path with forward slashes, for example "a\b"
                        ' becomes "a/b".
                        strValueEx = strValueEx.Replace("\", "/")
                    End If
                    ' The VB Trim function turns Nothing into an empty string, so a Nothing
                    ' dictionary value reaches the collectors as "". strValueEx goes through
                    ' String.Trim instead, which throws on Nothing. That can only happen here
                    ' if StripStartTags returned Nothing.
                    strValue = Trim(strValue)
                    ' Trim runs after the slash replacement and removes only the outer whitespace.
                    ' " Site/app " becomes "Site/app", while spaces inside a segment, as in
                    ' "Default Web Site", stay.
                    strValueEx = strValueEx.Trim()
                    ' A case is chosen by its exact label text, including spaces. Plain labels
                    ' and their "Vir" twins run the same collector with the same arguments. A
                    ' tab name matching no label collects nothing, but the export after the
                    ' Select still runs for that key when _isWholeIISServerComparison is
                    ' False.
                    Select Case reportTabName
                        ' "General" has no "Vir" twin; only this label reaches
                        ' CollectVirDirGeneralData.
                        Case "General"
                            ' Whole-server mode ignores the server parsed from the key and
                            ' runs the same key against both servers in a fixed order,
                            ' reference first and then compare. Each pass sets _serverName,
                            ' the two flags and the MDB path before collecting, and exports
                            ' straight after. This way each export is called with that pass's
                            ' server and flags.
                            If isWholeIISServer Then
                                ' Replaces the server taken from the key; the export of this
                                ' pass receives _serverName as an argument.
                                _serverName = referenceServer
                                ' These are ByVal parameters, so reassigning them changes only
                                ' this call. Once a whole-server branch has run they hold the
                                ' compare-pass values, False and True, for the rest of the
                                ' call, including the export after the Select.
                                isreferenceVirDir = True
                                ' In whole-server mode the two flags are always set to opposite
                                ' values, whatever the caller passed in. Here the reference pass
                                ' gets True and False.
                                isCompareVirDir = False
                                ' setMDBPath gets the same reference/compare pair as the flags
                                ' just set. Keep it ahead of the collect and the export so the
                                ' MDB selection and the flags agree for the whole pass.
                                setMDBPath(_MDBName, True, False)
                                ' The collector's two arguments are identical in both passes and
                                ' carry no server or pass information. Any difference between the
                                ' passes can reach it only through the _serverName and MDB
                                ' selection set just above.
                                CollectVirDirGeneralData(strValue, strValueEx)
                                ' The navigation key depends only on strKey, so it comes out
                                ' identical in the reference and compare passes. The True flag
                                ' selects the form handed to the export.
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                ' A navigation key such as "Default Web Site\app" becomes "Default
                                ' Web Site/app". This matches the slash form used for the
                                ' collector path.
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ' The fixed False, True pair and
                                ' isWebSiteSetting/isDotNetSetting are the same in every
                                ' export call of this method. Between the two passes only the
                                ' flags and _serverName differ.
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                ' Second pass: the same strValue and strValueEx as the
                                ' reference pass, now with _serverName set to compareServer,
                                ' the flags swapped and the MDB path switched by
                                ' setMDBPath(_MDBName, False, True).
                                _serverName = compareServer
                                ' The flags are reassigned before setMDBPath and the collect,
                                ' mirroring the reference pass. The export at the end of this pass
                                ' reads these new values.
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                ' The MDB selection switches only after the reference export has
                                ' finished. Swapping this call above that export would make the
                                ' reference pass export under the compare selection.
                                setMDBPath(_MDBName, False, True)
                                ' Runs the collector again with exactly the inputs used in the
                                ' reference pass; only the server, flags and MDB path set
                                ' above differ.
                                CollectVirDirGeneralData(strValue, strValueEx)
                                ' This produces the same text as the reference pass, because
                                ' strKey has not changed. It is computed again instead of reusing
                                ' the earlier value.
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ' Follows the compare collect, mirroring the reference pass,
                                ' so each export comes after the collect of its own pass.
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass mode changes no server, flag or MDB path. The
                                ' collector runs with the server parsed from the key and the
                                ' flags exactly as the caller passed them, because
                                ' isWholeIISServer never changes within a call.
                                CollectVirDirGeneralData(strValue, strValueEx)
                            End If

                        ' "ASP" and "VirASP" both run CollectVirDirASPSettingData, using the
                        ' same two-pass pattern as "General".
                        Case "ASP"
                            ' isWholeIISServer never changes within a call. Every key under this
                            ' tab therefore takes the same branch.
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' This receives exactly the strValue and strValueEx that the
                                ' compare pass receives a few lines below. Both were built once
                                ' for the key, before the Select.
                                CollectVirDirASPSettingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                ' Passes interleave per key: key 1 reference, key 1 compare, key 2
                                ' reference, and so on. The method never finishes all reference
                                ' work before starting the compare work.
                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirASPSettingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' In single-pass mode _serverName was last set by key parsing. The
                                ' collector runs with the server named in this key, or in the most
                                ' recent key that had a backslash.
                                CollectVirDirASPSettingData(strValue, strValueEx)
                            End If

                        ' "Authentication" and "VirAuthentication" share
                        ' CollectVirDirAuthenticationData.
                        Case "Authentication"
                            If isWholeIISServer Then
                                ' referenceServer defaults to "" when the caller omits it. In that
                                ' case this pass and its export run with an empty _serverName, and
                                ' nothing here rejects it.
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirAuthenticationData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ' The reference export receives True, False as its first two
                                ' arguments, and the compare export receives False, True. It also
                                ' gets both server names and the current pass's _serverName.
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                ' This compare collect runs only if everything in the reference
                                ' pass succeeded. Otherwise the inner Catch logs the error, the
                                ' loop moves to the next key, and the MDB selection stays as the
                                ' reference pass set it.
                                CollectVirDirAuthenticationData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect. No setMDBPath runs anywhere on this path,
                                ' so the collector uses whatever MDB selection was active when the
                                ' method was called.
                                CollectVirDirAuthenticationData(strValue, strValueEx)
                            End If

                        ' "CGI" and "VirCGI" share CollectVirDirCGIData.
                        Case "CGI"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                ' Both setMDBPath calls pass _MDBName unchanged. Only the
                                ' reference/compare pair of flags tells the two passes apart.
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirCGIData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirCGIData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' The flags here are exactly what the caller passed. With both
                                ' optional flags omitted they are False and False, a combination
                                ' the whole-server branches never produce.
                                CollectVirDirCGIData(strValue, strValueEx)
                            End If

                        ' "Compression" has no "Vir" twin; only this label reaches
                        ' CollectVirDirCompression.
                        Case "Compression"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirCompression(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ' If this export throws, the compare pass below is skipped for
                                ' this key. The inner Catch logs the message and the loop
                                ' continues with the next key.
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                ' Every key's reference pass calls setMDBPath(_MDBName, True,
                                ' False) again. A selection left on compare by a finished key, or
                                ' on reference by a failed one, therefore does not carry into the
                                ' next key's reference collect.
                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirCompression(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' A failure in this single-pass collect also skips the export
                                ' after the Select for this key, because both sit in the same
                                ' inner Try.
                                CollectVirDirCompression(strValue, strValueEx)
                            End If

                        ' "Default Documents" and "VirDefault Documents" share
                        ' CollectVirDirDefaultDocData.
                        Case "Default Documents"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirDefaultDocData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                ' _serverName keeps compareServer after this key finishes. The
                                ' next key overwrites it by parsing, if that key has a backslash,
                                ' and then immediately with referenceServer, so whole-server
                                ' passes never depend on the parsed name.
                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirDefaultDocData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect; the export after the Select follows it
                                ' directly when _isWholeIISServerComparison is False.
                                CollectVirDirDefaultDocData(strValue, strValueEx)
                            End If

                        ' "Directory Browsing" and "VirDirectory Browsing" share
                        ' CollectVirDirBrowsingData.
                        Case "Directory Browsing"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect for this tab; the compare collect below
                                ' repeats it with the same two arguments.
                                CollectVirDirBrowsingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirBrowsingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Example of carry-over: with keys "SRV1\Site\a" and then "plain",
                                ' the second key runs this collector with _serverName "SRV1" and
                                ' the first key's value and path, because "plain" has no backslash
                                ' to refresh them.
                                CollectVirDirBrowsingData(strValue, strValueEx)
                            End If

                        ' "Error Page" has no "Vir" twin; only this label reaches
                        ' CollectVirDirErrorPageData.
                        Case "Error Page"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirErrorPageData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ' Each export here receives all three server values at once:
                                ' _serverName for the current pass, plus referenceServer and
                                ' compareServer as passed in.
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirErrorPageData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect. The two arguments are the trimmed
                                ' dictionary value and the slash-form path of the current key.
                                CollectVirDirErrorPageData(strValue, strValueEx)
                            End If

                        ' "Failed Request Tracing" has no "Vir" twin; only this label reaches
                        ' CollectVirDirFailedRequestData.
                        Case "Failed Request Tracing"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirFailedRequestData(strValue, strValueEx)
                                ' The navigation key is derived from the raw strKey with the True
                                ' flag, not from strValueEx. The export and the collector can
                                ' therefore receive different forms of the same key.
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirFailedRequestData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect; _serverName and the flags are left exactly
                                ' as key parsing and the caller set them.
                                CollectVirDirFailedRequestData(strValue, strValueEx)
                            End If

                        ' "Handler Mappings" and "VirHandler Mappings" share
                        ' CollectVirDirHandlerMappingData.
                        Case "Handler Mappings"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirHandlerMappingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                ' This runs only if setMDBPath(_MDBName, False, True) above
                                ' returned normally. An exception there skips both the compare
                                ' collect and the compare export for this key.
                                CollectVirDirHandlerMappingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab; its "Vir" twin below runs the
                                ' same call.
                                CollectVirDirHandlerMappingData(strValue, strValueEx)
                            End If

                        ' "HTTP Response Headers" and "VirHTTP Response Headers" share
                        ' CollectVirDirHTTPHeadersData.
                        Case "HTTP Response Headers"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' strValue can be "" here even when the dictionary held Nothing,
                                ' because the VB Trim applied before the Select turns Nothing into
                                ' "".
                                CollectVirDirHTTPHeadersData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirHTTPHeadersData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                CollectVirDirHTTPHeadersData(strValue, strValueEx)
                            End If

                        ' "MIME Types" has no "Vir" twin; only this label reaches
                        ' CollectVirDirMIMETypeData.
                        Case "MIME Types"
                            If isWholeIISServer Then
                                ' Trace: key "SRV1\Site\app" with reference server "A" and compare
                                ' server "B". The parsed "SRV1" is replaced here by "A", the first
                                ' collect and export run for "A", then both run again for "B".
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirMIMETypeData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirMIMETypeData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect; a key with a leading backslash reached it
                                ' with _serverName taken from index 2 of the split key.
                                CollectVirDirMIMETypeData(strValue, strValueEx)
                            End If

                        ' "Modules" has no "Vir" twin; only this label reaches
                        ' CollectVirDirModuleData.
                        Case "Modules"
                            ' The whole-server test is repeated inside each case rather than
                            ' around the Select. A tab name that matches no case skips both passes
                            ' for every key.
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirModuleData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                ' Compare collect under the selection just set by
                                ' setMDBPath(_MDBName, False, True).
                                CollectVirDirModuleData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab.
                                CollectVirDirModuleData(strValue, strValueEx)
                            End If

                        ' "Output Caching" is served by CollectVirDirCatchingData and has no
                        ' "Vir" twin.
                        Case "Output Caching"
                            ' Only this exact label reaches this case's collector; a tab name
                            ' spelled differently falls through the Select with nothing collected.
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirCatchingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirCatchingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect; any exception here is logged by the inner
                                ' Catch with only its message.
                                CollectVirDirCatchingData(strValue, strValueEx)
                            End If

                        ' "Compilation" and "VirCompilation" share
                        ' CollectVirDirCompilationData.
                        Case "Compilation"
                            ' Count example: three keys in whole-server mode give six collects and
                            ' six exports from the branches. If _isWholeIISServerComparison is
                            ' False, three more exports follow, one per key.
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirCompilationData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                ' Compare collect, followed directly by its own export.
                                CollectVirDirCompilationData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab; its "Vir" twin below runs the
                                ' same call.
                                CollectVirDirCompilationData(strValue, strValueEx)
                            End If

                        ' "Globalization" and "VirGlobalization" share
                        ' CollectVirDirGlobalizationData.
                        Case "Globalization"
                            ' IsCancelComparisonReports is read only at the top of each key.
                            ' Setting it between the reference and compare passes does not stop
                            ' the compare pass of the current key.
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirGlobalizationData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirGlobalizationData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab.
                                CollectVirDirGlobalizationData(strValue, strValueEx)
                            End If

                        ' "Profile" and "VirProfile" share CollectVirDirProfileData.
                        Case "Profile"
                            ' "VirProfile" repeats this whole block separately. A change made here
                            ' does not reach that label, so the two have to be edited together to
                            ' stay alike.
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirProfileData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirProfileData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab.
                                CollectVirDirProfileData(strValue, strValueEx)
                            End If

                        ' "Trust Levels" and "VirTrust Levels" share CollectVirDirTrustData.
                        Case "Trust Levels"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirTrustData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ' _topSelectedTabName and _bottomSelectedTabName are class fields
                                ' read at each export call, not values captured when the method
                                ' started.
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirTrustData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab.
                                CollectVirDirTrustData(strValue, strValueEx)
                            End If

                        ' "Application Settings" has no "Vir" twin; only this label reaches
                        ' CollectVirDirApplicationSetting.
                        Case "Application Settings"
                            ' As in every case, isWholeIISServer is forwarded to each export
                            ' together with both server names, so the export sees the mode as well
                            ' as the current pass.
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirApplicationSetting(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirApplicationSetting(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab.
                                CollectVirDirApplicationSetting(strValue, strValueEx)
                            End If

                        ' This label ends with a space, so reportTabName must carry the same
                        ' trailing space to select it. "Connection Strings" without the space
                        ' matches no case and collects nothing. There is no "Vir" twin.
                        Case "Connection Strings "
                            ' A reportTabName of exactly "Connection Strings " with the trailing
                            ' space is the only value that selects this two-pass block.
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirConnectionStringsData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirConnectionStringsData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab.
                                CollectVirDirConnectionStringsData(strValue, strValueEx)
                            End If

                        ' "Machine Key" and "VirMachine Key" share
                        ' CollectVirDirMachineKeyData.
                        Case "Machine Key"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' The collector path comes from strKey through the strip calls,
                                ' not from strStartTag. The server segment picked from the split
                                ' does not alter the path passed here.
                                CollectVirDirMachineKeyData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirMachineKeyData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab; its "Vir" twin below runs the
                                ' same call.
                                CollectVirDirMachineKeyData(strValue, strValueEx)
                            End If

                        ' "Pages and Controls" and "VirPages and Controls" share
                        ' CollectVirDirPagesData.
                        Case "Pages and Controls"
                            ' isWebSiteSetting and isDotNetSetting default to False and are never
                            ' reassigned in this method. Every export in the call receives the
                            ' values the caller gave.
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirPagesData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirPagesData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab.
                                CollectVirDirPagesData(strValue, strValueEx)
                            End If

                        ' "Providers" and "VirProviders" share CollectVirDirProviderData.
                        Case "Providers"
                            ' If the caller passes the same name as referenceServer and
                            ' compareServer, both passes still run. That gives two collects and
                            ' two exports under one server name, told apart only by the flags and
                            ' MDB selection.
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirProviderData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirProviderData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab.
                                CollectVirDirProviderData(strValue, strValueEx)
                            End If

                        ' "Session State" and "VirSession State" share
                        ' CollectVirDirSessionStateData.
                        Case "Session State"
                            ' In single-pass mode each key's collect and export are adjacent: key
                            ' 1 collect, key 1 export, key 2 collect, and so on, provided
                            ' _isWholeIISServerComparison is False.
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirSessionStateData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirSessionStateData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab.
                                CollectVirDirSessionStateData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "Handler Mappings"; only the label
                        ' differs.
                        Case "VirHandler Mappings"
                            ' The server named in the key is not checked against referenceServer
                            ' or compareServer. A key naming a third server is still collected
                            ' against the two given servers.
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirHandlerMappingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirHandlerMappingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirHandlerMappingData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "ASP".
                        Case "VirASP"
                            ' This block is a separate copy of the "ASP" block. The same collector
                            ' runs, so for this key the output cannot be told apart from the one
                            ' for "ASP".
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                CollectVirDirASPSettingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirASPSettingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirASPSettingData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "HTTP Response Headers".
                        Case "VirHTTP Response Headers"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect; only the current strValue and strValueEx pair
                                ' is passed, exactly as in the plain label's block.
                                CollectVirDirHTTPHeadersData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirHTTPHeadersData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirHTTPHeadersData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "Authentication".
                        Case "VirAuthentication"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect under this label, run after
                                ' setMDBPath(_MDBName, True, False).
                                CollectVirDirAuthenticationData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirAuthenticationData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirAuthenticationData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "Default Documents".
                        Case "VirDefault Documents"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect under this label.
                                CollectVirDirDefaultDocData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirDefaultDocData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirDefaultDocData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "CGI".
                        Case "VirCGI"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect under this label.
                                CollectVirDirCGIData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirCGIData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirCGIData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "Directory Browsing".
                        Case "VirDirectory Browsing"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect under this label.
                                CollectVirDirBrowsingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirBrowsingData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirBrowsingData(strValue, strValueEx)
                            End If

                        ' Unlike the other "Vir" labels, this one has no space-separated plain
                        ' twin; only "VirtualDirectorySize" reaches
                        ' CollectVirtualDirectorySize.
                        Case "VirtualDirectorySize"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Takes the same (value, path) pair as every other collector here,
                                ' so the path built before the Select also serves this tab.
                                CollectVirtualDirectorySize(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirtualDirectorySize(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect for this tab.
                                CollectVirtualDirectorySize(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "Compilation".
                        Case "VirCompilation"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect under this label.
                                CollectVirDirCompilationData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirCompilationData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirCompilationData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "Globalization".
                        Case "VirGlobalization"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect under this label.
                                CollectVirDirGlobalizationData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirGlobalizationData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirGlobalizationData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "Trust Levels".
                        Case "VirTrust Levels"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect under this label.
                                CollectVirDirTrustData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirTrustData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirTrustData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "Profile".
                        Case "VirProfile"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect under this label.
                                CollectVirDirProfileData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirProfileData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirProfileData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "Machine Key".
                        Case "VirMachine Key"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect under this label.
                                CollectVirDirMachineKeyData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirMachineKeyData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirMachineKeyData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "Pages and Controls".
                        Case "VirPages and Controls"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect under this label.
                                CollectVirDirPagesData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirPagesData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirPagesData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "Providers".
                        Case "VirProviders"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect under this label.
                                CollectVirDirProviderData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirProviderData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label.
                                CollectVirDirProviderData(strValue, strValueEx)
                            End If

                        ' Same collector and arguments as "Session State".
                        Case "VirSession State"
                            If isWholeIISServer Then
                                _serverName = referenceServer
                                isreferenceVirDir = True
                                isCompareVirDir = False
                                setMDBPath(_MDBName, True, False)
                                ' Reference collect under this label.
                                CollectVirDirSessionStateData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)

                                _serverName = compareServer
                                isreferenceVirDir = False
                                isCompareVirDir = True
                                setMDBPath(_MDBName, False, True)
                                CollectVirDirSessionStateData(strValue, strValueEx)
                                navigateToKeyValue = StripStartforVirDir(strKey, True)
                                navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                                ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                            Else
                                ' Single-pass collect under this label; this is the last case, so
                                ' any other tab name reaches the test below with nothing
                                ' collected.
                                CollectVirDirSessionStateData(strValue, strValueEx)
                            End If

                    End Select
                    ' This test reads the field _isWholeIISServerComparison, not the
                    ' isWholeIISServer parameter. When the parameter is True, the matched
                    ' branch has already exported for both servers. If the field is False at
                    ' that point, this export runs once more with the values left by the
                    ' compare pass: compareServer as _serverName and the flags False, True.
                    ' The two values must agree to get exactly one export per pass.
                    If Not _isWholeIISServerComparison Then
                        ' Built the same way as in the whole-server branches, so single-pass
                        ' and two-pass exports receive the same navigation key for a given
                        ' strKey.
                        navigateToKeyValue = StripStartforVirDir(strKey, True)
                        ' Same slash form as in the branch exports, for example "Site\app" becomes
                        ' "Site/app".
                        navigateToKeyValue = navigateToKeyValue.Replace("\", "/")
                        ' Runs for every key that got past the cancel check, including keys
                        ' whose tab name matched no case. In single-pass mode it receives the
                        ' flags exactly as passed in and the server parsed from the key, or
                        ' the one kept from an earlier key when this key has no backslash.
                        ExportDataforWebSitesorVirDir(isreferenceVirDir, isCompareVirDir, _topSelectedTabName, _bottomSelectedTabName, False, True, isWebSiteSetting, isDotNetSetting, navigateToKeyValue, _serverName, isWholeIISServer, referenceServer, compareServer)
                    End If
                End If
                Catch keyEx As Exception
                    ' Logging here without rethrowing is what lets the loop continue with the next
                    ' key. The outer Catch is then reached only by failures outside this Try, such
                    ' as a Nothing commonValue.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", MethodBase.GetCurrentMethod().Name, keyEx.Message)
                End Try
            Next
        Catch ex As Exception
            ' Only the exception message is written, under the class label and the method name
            ' read through reflection. The key being processed and the pass that failed are
            ' not part of the entry.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Common", MethodBase.GetCurrentMethod().Name, ex.Message)
        Finally
            ' The Finally runs on every exit from the outer Try: normal completion, Exit For on
            ' cancellation, and after the outer Catch.
            dsCollection = Nothing
            adapter = Nothing
            clsDatabase = Nothing
        End Try
    End Sub

#End Region

End Class
