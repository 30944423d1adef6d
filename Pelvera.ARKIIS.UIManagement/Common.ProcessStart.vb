Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.IO
Imports Pelvera.Office.Application

Partial Public Class Common
    Implements Pelvera.ARKIIS.Common.ISchedule, Pelvera.ARKIIS.Common.ICustomReports, System.IDisposable

    ''' <summary>
    ''' Runs the data collection for one report request. Built-in reports are handled on their own.
    ''' Otherwise up to two passes run: web server settings when _webSiteSetting is set, and .NET
    ''' settings when _dotNetSetting is set. Within each pass, TreeviewImageKey chooses website,
    ''' application or virtual directory handling. _topSelectedTabName then chooses the category,
    ''' and the report mode chooses power export, comparison, favourites or plain collection. Each
    ''' pass selects its data store through setMDBPath before any data is written. Any exception is
    ''' logged and swallowed, so the caller always sees a normal return.
    ''' </summary>
    Public Sub processStatusUpdater_ProcessStart(ByVal sender As System.Object, ByVal e As Pelvera.Office.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' The whole body shares this one Try, so the first exception anywhere ends the call. That
        ' covers setMDBPath, a report generator constructor, an enumeration or a collector. All
        ' remaining work in both the web server chain and the separate .NET chain is then skipped.
        ' For example, if a collector throws during the web server website pass, the .NET pass
        ' further down never starts in that call, even with _dotNetSetting on.
        Try
            Dim virtualpath As String = String.Empty
            Dim objDataBase As Pelvera.ARKIIS.Common.DataBase = New Pelvera.ARKIIS.Common.DataBase
            Dim strApplicationPath As String = String.Empty
            Dim strVirtualDirectoryPath As String = String.Empty

            ' Cancel is enabled before any data is gathered, so a long enumeration can be
            ' cancelled from the start. The later assignments set the same value again.
            processStatusUpdater.CanCancel = True
            ' Cleared on every run. Only the application branches set it to True, so a previous
            ' application-level run does not carry over into a website or virtual directory run.
            _IsApplicationLevel = False

            ' The built-in report path ignores TreeviewImageKey, _webSiteSetting and
            ' _dotNetSetting entirely. It routes on BuiltinReportsTabName alone. virtualpath is
            ' only filled in this non-built-in path.
            If Not IsBuiltinReportsSelected Then
                ' virtualpath is the selected website ID, not a directory path. It is passed
                ' unchanged to every application and virtual directory collector below. The
                ' website collectors take no argument.
                virtualpath = _SelectedWebsiteID
                ' Server, WebSite, group and GARight nodes are all handled as website-level
                ' selections. The condition uses Or and And, so every comparison is evaluated even
                ' after the result is known.
                If ((TreeviewImageKey = "Server" Or TreeviewImageKey = "WebSite" Or TreeviewImageKey = "group" Or TreeviewImageKey = "GARight") And (_webSiteSetting = True)) Then
                    ' Websites collect into _MDBName, selected just below. Application nodes use
                    ' their own store, _applicationWebSiteMDBName, while virtual directories share
                    ' _MDBName with websites.
                    processStatusUpdater.CanCancel = True

                    'Collect General Data
                    setMDBPath(_MDBName, False, False)

                    ' Power export is tested before comparison and favourites. When several modes
                    ' are set together, only the export runs. Every case below makes the same
                    ' call, so the Select only acts as a list of accepted tab names. A tab not
                    ' listed exports nothing.
                    If ISPowerExport Then
                        ' Reached only for a website-level node with _webSiteSetting on and
                        ' ISPowerExport set. The table name and key column are literal arguments,
                        ' independent of the store chosen just above by setMDBPath. Changing one
                        ' of them does not change the other.
                        Select Case _topSelectedTabName
                            Case "General"
                                ' General is the first of fifteen web server labels accepted here.
                                ' The same fifteen appear, in the same order, in the comparison,
                                ' favourites and plain website Selects of this branch. A tab added
                                ' to only some of those Selects works in those modes and silently
                                ' does nothing in the rest.
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "ASP"
                                ' ASP, like every label in this Select, reaches the export call
                                ' through _topSelectedTabName. The literal in the Case is only
                                ' compared and is never passed on itself.
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Authentication"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "CGI"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Compression"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Default Documents"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Directory Browsing"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Error Page"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Failed Request Tracing"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Handler Mappings"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "HTTP Response Headers"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "ISAPI Filters"
                                ' ISAPI Filters is accepted for website-level export. The
                                ' application and virtual directory export Selects further down
                                ' have no case for it, so a website-level node is the only place
                                ' in the non-built-in path where this tab exports.
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "MIME Types"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Modules"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Output Caching"
                                ' Output Caching is the last accepted label. A .NET label such as
                                ' Compilation passes through this Select with no effect. It is
                                ' picked up by the .NET chain further down only if _dotNetSetting
                                ' is also on; otherwise nothing is exported.
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                        End Select
                    ElseIf IsComparisonReports Then
                        ' A new report generator is built for each comparison run from the product
                        ' identity and the current error log file. It is released again after the
                        ' Select, so it lives only for this comparison pass.
                        _instReportGenerator = New Pelvera.ReportViewer.Manager.Main(Pelvera.ARKIIS.Common.Product.FullName, Pelvera.ARKIIS.Common.Product.Version, Pelvera.ARKIIS.Common.Product.ShortName, Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath(), Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.ErrorLogFile, False, Pelvera.ARKIIS.Common.Product.EvalMessage, 10, False, False, False, False)

                        ' Every case below has one of two shapes: a single whole-server call, or a
                        ' four-step baseline and compare sequence. The generator built just above
                        ' stays in _instReportGenerator while every call in this Select runs.
                        Select Case _topSelectedTabName
                            Case "General"
                                ' In the whole-server form only BaselineWebSite is passed and
                                ' CompareWebSite is not used at all. A compare website selection
                                ' therefore has no effect on a whole-server run.
                                If _isWholeIISServerComparison Then
                                    ' A whole-server comparison makes one call carrying both
                                    ' server names. There is no setMDBPath switch between baseline
                                    ' and compare, so it runs against the store selected when this
                                    ' branch was entered. The last two flags are True, False for
                                    ' every web server tab. The .NET comparisons further down pass
                                    ' False, True in that position instead.
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    ' Order matters here. The store is switched with the flag pair
                                    ' True, False, and then the baseline pass runs with the same
                                    ' pair. Then the store is switched with False, True, and the
                                    ' compare pass runs with that pair. Each enumeration uses
                                    ' whatever store the setMDBPath call just before it selected.
                                    ' Swapping or dropping either setMDBPath call would put
                                    ' baseline and compare data into the wrong store. The same
                                    ' four-step sequence repeats in every comparison case below.
                                    setMDBPath(_MDBName, True, False)
                                    ' Baseline call arguments, in order: the website; the pair
                                    ' True, False, the same pair just given to setMDBPath; False
                                    ' for whole-server; two empty server names, since the per-site
                                    ' form has no server pair; and the web server pair True,
                                    ' False. The compare call two lines down changes only the
                                    ' website and the first pair.
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    ' Flips the store to the compare variant. The pair False, True
                                    ' mirrors the second and third arguments of the next call.
                                    setMDBPath(_MDBName, False, True)
                                    ' CompareWebSite replaces BaselineWebSite here. If this call
                                    ' throws, the baseline pass above has already finished. A
                                    ' failed comparison can therefore leave the baseline side
                                    ' fully written and the compare side partial.
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            ' ASP runs the same four steps as General. Each per-site case ends
                            ' with the compare variant of _MDBName selected, not the plain False,
                            ' False store chosen on entry. That variant stays selected after the
                            ' method returns, until some branch of a later run calls setMDBPath
                            ' again.
                            Case "ASP"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            Case "Authentication"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            Case "CGI"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            Case "Compression"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            Case "Default Documents"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            Case "Directory Browsing"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            Case "Error Page"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            Case "Failed Request Tracing"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            Case "Handler Mappings"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            Case "HTTP Response Headers"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            ' ISAPI Filters is compared at website level with the web server pair
                            ' True, False. The virtual directory comparison Select has no case for
                            ' this label.
                            Case "ISAPI Filters"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            Case "MIME Types"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            Case "Modules"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If

                            ' Output Caching closes the list. A .NET label reaching this Select
                            ' matches nothing, yet the generator above is still built and cleared
                            ' below. Such a run creates and discards one generator without
                            ' comparing anything here.
                            Case "Output Caching"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", True, False)
                                End If
                        End Select
                        ' The generator is only released on the normal path. If an enumeration
                        ' throws, control jumps to the Catch and the field keeps the instance
                        ' built for this run. The next comparison run replaces it when it builds
                        ' its own.
                        _instReportGenerator = Nothing
                    ElseIf (_isgroupNameSelected And _groupName <> String.Empty) Then
                        'Collect data for Favorites
                        Select Case _topSelectedTabName
                            ' The favourites condition uses And, so both _isgroupNameSelected and
                            ' _groupName are evaluated. Visual Basic string comparison treats
                            ' Nothing as equal to String.Empty. A group name of Nothing therefore
                            ' fails the test just like an empty one, and the run falls through to
                            ' plain website collection.
                            Case "General"
                                ' _isGroupLevel only changes the last argument. The table name,
                                ' the group name and the _serverName threading are the same in
                                ' both arms.
                                If _isGroupLevel Then
                                    ' The current _serverName is passed in and replaced by the
                                    ' return value. A later favourites call in this run or the
                                    ' next one sees the updated name. The final flag is
                                    ' _isGroupLevel, so group-level and single-entry favourites
                                    ' share the same table, tblFavoriteWebSites.
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    ' The non-group form differs only in passing False. Favourites
                                    ' make no store switch of their own, so the store is still
                                    ' _MDBName with False, False from the branch entry.
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If

                            ' The returned name overwrites _serverName, as in General.
                            ' EnumSelectedVirtualdirectoriesforPowerExport uses that same field,
                            ' together with TaskName, to filter the rows it reads. A favourites
                            ' run here therefore changes which server a later application or
                            ' virtual directory export on this object looks up.
                            Case "ASP"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If


                            Case "Authentication"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If


                            Case "CGI"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If


                            Case "Compression"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If


                            Case "Default Documents"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If


                            Case "Directory Browsing"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If


                            ' Favourites build no report generator, unlike the comparison branch,
                            ' so nothing has to be released after this Select.
                            Case "Error Page"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If


                            Case "Failed Request Tracing"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If

                            Case "Handler Mappings"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If


                            Case "HTTP Response Headers"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If


                            ' ISAPI Filters is accepted for favourites at website level. The
                            ' favourites table stays tblFavoriteWebSites for every label, whether
                            ' web server or .NET.
                            Case "ISAPI Filters"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If


                            Case "MIME Types"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If


                            Case "Modules"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If


                            ' If the favourites call throws, the exception leaves before the
                            ' result is stored. _serverName then keeps the value it had before the
                            ' call.
                            Case "Output Caching"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If
                        End Select

                    Else
                        'Collect data for WebSites
                        Select Case _topSelectedTabName
                            ' The website collectors take no parameters. With no Case Else, a tab
                            ' name not listed here collects nothing and raises no error.
                            Case "General"
                                ' CollectWebSitesGeneralData is also the collector the built-in
                                ' General and ApplicationPool reports call further down. Here it
                                ' runs with _MDBName selected instead of _webSiteMDBName.
                                CollectWebSitesGeneralData()
                            Case "ASP"
                                CollectASPData()
                            Case "Authentication"
                                CollectAuthenticationData()
                            Case "CGI"
                                CollectCGIData()
                            Case "Compression"
                                CollectCompressionData()
                            Case "Default Documents"
                                CollectDefaultDocumentData()
                            Case "Directory Browsing"
                                CollectDirectoryBrowsingData()
                            Case "Error Page"
                                CollectErrorPageData()
                            Case "Failed Request Tracing"
                                ' At website level, Failed Request Tracing maps to
                                ' CollectFRTracingData. The application and virtual directory
                                ' branches map the same label to CollectVirDirFailedRequestData.
                                CollectFRTracingData()
                            Case "Handler Mappings"
                                CollectHandlerMappingData()
                            Case "HTTP Response Headers"
                                CollectHTTPHeadersData()
                            Case "ISAPI Filters"
                                ' CollectISAPIFiltersData is reached only from this case. No
                                ' application, virtual directory or built-in case in this method
                                ' calls it.
                                CollectISAPIFiltersData()
                            Case "MIME Types"
                                CollectMIMETypeData()
                            Case "Modules"
                                CollectModuleData()
                            Case "Output Caching"
                                ' At website level, Output Caching uses CollectOutputCachingData.
                                ' The application and virtual directory branches, and the export
                                ' loop's dispatch, use CollectVirDirCatchingData for the same
                                ' label.
                                CollectOutputCachingData()
                        End Select


                    End If
                ElseIf (_webSiteSetting = True And TreeviewImageKey = "application") Then
                    'Collect data for Application
                    processStatusUpdater.CanCancel = True


                    ' Applications write to a store of their own rather than _MDBName. The .NET
                    ' application pass below uses _applicationDotNetMDBName in the same way.
                    setMDBPath(_applicationWebSiteMDBName, False, False)
                    ' Set after the store switch and before any export or collector runs. Nothing
                    ' later in this method sets it back to False, so it is still True after the
                    ' call returns. Only the reset at the top of the next run clears it.
                    _IsApplicationLevel = True

                    ' With ISPowerExport False, the plain collectors below run. They use the
                    ' one-argument collector form with the website ID, not the row-driven
                    ' two-argument form that the export loop uses.
                    If ISPowerExport Then
                        ' The application branch has only power export and plain collection. There
                        ' is no comparison or favourites case. With IsComparisonReports or a
                        ' favourites group selected, the plain application collectors in the Else
                        ' run instead.
                        Select Case _topSelectedTabName
                            ' The export method reads the rows of this table for the current
                            ' TaskName and _serverName from IISGlobalDatabase.mdb under the
                            ' startup path. That read path does not depend on the setMDBPath call
                            ' above. For each row it takes Site Index and Application Name, turns
                            ' backslashes into forward slashes and calls the two-argument
                            ' collector for the tab. For example, a row with site 3 and name
                            ' app\api reaches CollectVirdirGeneralData with "3" and "app/api".
                            Case "General"
                                ' Application exports go to tblApplicationsStandardPowerReports,
                                ' keyed by Site Index and Application Name. Websites use a single
                                ' Web Site Name key instead.
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            ' The export loop's own dispatch recognises ASP and every other label
                            ' accepted by this Select. Each tab listed here therefore reaches a
                            ' collector inside the loop.
                            Case "ASP"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Authentication"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "CGI"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Compression"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Default Documents"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Directory Browsing"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Error Page"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Failed Request Tracing"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Handler Mappings"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "HTTP Response Headers"
                                ' The export loop's dispatch lists no ISAPI Filters case either.
                                ' So even a label passed on from here would find no collector for
                                ' that tab inside the loop.
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            ' There is no ISAPI Filters case at application level. With no Case
                            ' Else, that tab collects and exports nothing here and no error is
                            ' raised. The virtual directory branch below handles it the same way.
                            Case "MIME Types"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Modules"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Output Caching"
                                ' If no rows match the task and server, the export method sets
                                ' _VirdirCountforSelectedVirDir to 0 and returns after its count
                                ' query, without opening a connection. _countSelectedVir then
                                ' keeps whatever value an earlier export left in it. The tab
                                ' produces nothing and raises no error.
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                        End Select
                    Else
                        'Collect data for Application
                        Select Case _topSelectedTabName
                            Case "General"
                                ' The application collectors reuse the virtual directory
                                ' collectors, with the selected website ID as their only input.
                                ' The store chosen above and _IsApplicationLevel being True are
                                ' what set application output apart from virtual directory output.
                                CollectVirdirGeneralData(virtualpath)
                            ' Here each collector receives one value, the selected website ID. In
                            ' power export the same collector names are called with two values per
                            ' row instead: a trimmed site and a slash-normalised path.
                            Case "ASP"
                                CollectVirDirASPSettingData(virtualpath)
                            Case "Authentication"
                                CollectVirDirAuthenticationData(virtualpath)
                            Case "CGI"
                                CollectVirDirCGIData(virtualpath)
                            Case "Compression"
                                CollectVirDirCompression(virtualpath)
                            Case "Default Documents"
                                CollectVirDirDefaultDocData(virtualpath)
                            Case "Directory Browsing"
                                CollectVirDirBrowsingData(virtualpath)
                            Case "Error Page"
                                CollectVirDirErrorPageData(virtualpath)
                            Case "Failed Request Tracing"
                                CollectVirDirFailedRequestData(virtualpath)
                            Case "Handler Mappings"
                                CollectVirDirHandlerMappingData(virtualpath)
                            Case "HTTP Response Headers"
                                CollectVirDirHTTPHeadersData(virtualpath)
                            Case "MIME Types"
                                CollectVirDirMIMETypeData(virtualpath)
                            Case "Modules"
                                CollectVirDirModuleData(virtualpath)
                            Case "Output Caching"
                                ' Output Caching maps to CollectVirDirCatchingData, the same
                                ' collector the virtual directory branch and the export loop's
                                ' dispatch use for that label.
                                CollectVirDirCatchingData(virtualpath)
                        End Select
                    End If

                ElseIf (_webSiteSetting = True And (TreeviewImageKey = "VirtualDirectory" Or TreeviewImageKey = "Virtual Directories")) Then
                    ' Virtual directories use _MDBName, the same store as websites, not an
                    ' application store. ISAPI Filters has no case in any Select of this branch.
                    processStatusUpdater.CanCancel = True
                    'Collect data for Virtualdirectory
                    setMDBPath(_MDBName, False, False)

                    ' Power export takes priority over comparison in this branch too, and each
                    ' listed tab makes the same export call.
                    If ISPowerExport Then
                        ' With ISPowerExport and IsComparisonReports both True, only this export
                        ' Select runs. The comparison branch, and with it the generator
                        ' construction, is never reached.
                        Select Case _topSelectedTabName
                            Case "General"
                                ' Virtual directory exports go to tblVirDirStandardPowerReports,
                                ' keyed by Site Index and Virtual Directory Name. As with the
                                ' other export Selects, only the listed tab names export anything.
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            ' Rows come from tblVirDirStandardPowerReports, and the path comes
                            ' from Virtual Directory Name instead of Application Name. The loop,
                            ' the per-row cancellation check and the dispatch are otherwise the
                            ' ones used for applications.
                            Case "ASP"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Authentication"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "CGI"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Compression"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Default Documents"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Directory Browsing"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Error Page"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Failed Request Tracing"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Handler Mappings"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "HTTP Response Headers"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "MIME Types"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Modules"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Output Caching"
                                ' The count query counts distinct rows, while the loop reads every
                                ' row. With three distinct rows and no cancellation,
                                ' _VirdirCountforSelectedVirDir is 3 and _countSelectedVir ends at
                                ' 4. If the table instead holds two identical rows, the count is 1
                                ' but both rows are dispatched, so _countSelectedVir ends at 3.
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                        End Select
                    ElseIf IsComparisonReports Then
                        ' Built the same way as the website comparison generator. The comparisons
                        ' below use BaselineVirtualDirectory and CompareVirtualDirectory in place
                        ' of the website pair.
                        _instReportGenerator = New Pelvera.ReportViewer.Manager.Main(Pelvera.ARKIIS.Common.Product.FullName, Pelvera.ARKIIS.Common.Product.Version, Pelvera.ARKIIS.Common.Product.ShortName, Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath(), Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.ErrorLogFile, False, Pelvera.ARKIIS.Common.Product.EvalMessage, 10, False, False, False, False)
                        ' Fourteen labels are listed here, the same as in the virtual directory
                        ' export Select. Each matched label is handed on unchanged through
                        ' _topSelectedTabName.
                        Select Case _topSelectedTabName
                            Case "General"
                                If _isWholeIISServerComparison Then
                                    ' In a whole-server comparison, baseline and compare both come
                                    ' from this single call, which is given the reference and
                                    ' compare server names. The per-directory form below switches
                                    ' the store between two calls instead.
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    ' The per-directory form switches to the baseline variant of
                                    ' _MDBName, the same store name the website comparison uses.
                                    ' Only the enumeration method and the selected directory
                                    ' differ from the website form.
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    ' CompareVirtualDirectory appears only in this per-directory
                                    ' call. The whole-server form above passes
                                    ' BaselineVirtualDirectory alone.
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            Case "ASP"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            Case "Authentication"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            Case "CGI"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            Case "Compression"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            Case "Default Documents"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            Case "Directory Browsing"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            ' Error Page and the other cases here repeat General line for line.
                            ' The Select has no shared body, so each case holds its own copy of
                            ' the baseline and compare calls.
                            Case "Error Page"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            Case "Failed Request Tracing"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            Case "Handler Mappings"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            Case "HTTP Response Headers"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            Case "MIME Types"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            Case "Modules"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If

                            ' A label with no case here, ISAPI Filters for example, still causes
                            ' the generator above to be built and then cleared, with no comparison
                            ' made.
                            Case "Output Caching"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, True, False)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", True, False)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", True, False)
                                End If
                        End Select

                        ' Releases the virtual directory comparison generator on the normal path.
                        ' If an enumeration throws, this reset is skipped, as in the website
                        ' branch.
                        _instReportGenerator = Nothing
                    Else
                        'Collect data for Virtualdirectory
                        Select Case _topSelectedTabName
                            ' Uses the same one-argument collectors as the application branch.
                            ' With a virtual directory node, neither application branch runs, so
                            ' _IsApplicationLevel is still False from the reset at the top.
                            Case "General"
                                CollectVirdirGeneralData(virtualpath)
                            Case "ASP"
                                CollectVirDirASPSettingData(virtualpath)
                            Case "Authentication"
                                CollectVirDirAuthenticationData(virtualpath)
                            Case "CGI"
                                CollectVirDirCGIData(virtualpath)
                            Case "Compression"
                                CollectVirDirCompression(virtualpath)
                            Case "Default Documents"
                                CollectVirDirDefaultDocData(virtualpath)
                            Case "Directory Browsing"
                                CollectVirDirBrowsingData(virtualpath)
                            Case "Error Page"
                                CollectVirDirErrorPageData(virtualpath)
                            Case "Failed Request Tracing"
                                CollectVirDirFailedRequestData(virtualpath)
                            Case "Handler Mappings"
                                CollectVirDirHandlerMappingData(virtualpath)
                            Case "HTTP Response Headers"
                                CollectVirDirHTTPHeadersData(virtualpath)
                            Case "MIME Types"
                                CollectVirDirMIMETypeData(virtualpath)
                            Case "Modules"
                                CollectVirDirModuleData(virtualpath)
                            Case "Output Caching"
                                CollectVirDirCatchingData(virtualpath)
                        End Select
                    End If
                End If


                ' This is a separate If chain, not an ElseIf of the web server chain above. When
                ' _webSiteSetting and _dotNetSetting are both true, both chains run in one call.
                ' The .NET tab names here never match the web server tab names above. So for a web
                ' server tab, this chain only re-selects the data store, and for an application it
                ' sets _IsApplicationLevel again. After the call, the .NET store choice is left in
                ' place.
                If (TreeviewImageKey = "Server" Or TreeviewImageKey = "WebSite" Or TreeviewImageKey = "group" Or TreeviewImageKey = "GARight") And _dotNetSetting Then
                    processStatusUpdater.CanCancel = True
                    ' .NET website data goes to _MDBName, the same store used by the web server
                    ' website pass. If both passes run, this call selects that store again.
                    setMDBPath(_MDBName, False, False)

                    ' Ten .NET labels are accepted here, and the same ten appear in every other
                    ' Select of this chain. Connection Strings is one of them, with its trailing
                    ' space.
                    If ISPowerExport Then
                        Select Case _topSelectedTabName
                            Case "Compilation"
                                ' .NET website exports use the same table and key column as web
                                ' server website exports, tblWebsitesStandardPowerReports and Web
                                ' Site Name. Only the tab name passed differs.
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Globalization"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Profile"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Trust Levels"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Application Settings"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            ' This label ends with a space. Only a tab name with that exact
                            ' trailing space reaches this case, and every .NET Select in this
                            ' method uses the same spelling. Changing the label in one place but
                            ' not the others would silently drop Connection Strings from the
                            ' branches left unchanged.
                            Case "Connection Strings "
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Machine Key"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Pages and Controls"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Providers"
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")
                            Case "Session State"
                                ' Session State is the last .NET label. A web server label
                                ' reaching this Select exports nothing here, because the web
                                ' server chain above has already dealt with it.
                                EnumSelectedWebSitesforPowerExport(_topSelectedTabName, "tblWebsitesStandardPowerReports", "Web Site Name")

                        End Select
                    ElseIf IsComparisonReports Then
                        ' Same construction as in the web server comparison branch, released again
                        ' once the Select ends.
                        _instReportGenerator = New Pelvera.ReportViewer.Manager.Main(Pelvera.ARKIIS.Common.Product.FullName, Pelvera.ARKIIS.Common.Product.Version, Pelvera.ARKIIS.Common.Product.ShortName, Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath(), Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.ErrorLogFile, False, Pelvera.ARKIIS.Common.Product.EvalMessage, 10, False, False, False, False)
                        ' With both settings on and a website-level node, the web server chain has
                        ' already built and cleared one generator before this one is built. For a
                        ' .NET tab, that first generator compared nothing.
                        Select Case _topSelectedTabName
                            Case "Compilation"
                                If _isWholeIISServerComparison Then
                                    ' The last two flags are False, True for every .NET tab. The
                                    ' web server comparisons pass True, False there. Apart from
                                    ' that, the arguments and the baseline-then-compare store
                                    ' switching are the same as in the web server comparison
                                    ' branch.
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    ' The baseline .NET call keeps the two empty server names of
                                    ' the per-site form. Only its trailing flag pair separates it
                                    ' from the web server baseline call.
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    ' After this case the compare variant of _MDBName stays
                                    ' selected. Every branch of the next run that reaches
                                    ' setMDBPath selects the plain False, False store on entry.
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", False, True)
                                End If

                            Case "Globalization"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", False, True)
                                End If

                            Case "Profile"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", False, True)
                                End If

                            Case "Trust Levels"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", False, True)
                                End If

                            Case "Application Settings"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", False, True)
                                End If

                            ' The label reaches the enumeration unchanged as the first argument,
                            ' trailing space included.
                            Case "Connection Strings "
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", False, True)
                                End If


                            Case "Machine Key"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", False, True)
                                End If

                            Case "Pages and Controls"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", False, True)
                                End If

                            Case "Providers"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", False, True)
                                End If

                            Case "Session State"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, BaselineWebSite, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedWebSitesforComparisonReports(_topSelectedTabName, CompareWebSite, False, True, False, "", "", False, True)
                                End If
                        End Select
                        ' Releases the .NET website comparison generator once every case in this
                        ' Select has had its chance to run.
                        _instReportGenerator = Nothing
                    ElseIf (_isgroupNameSelected And _groupName <> String.Empty) Then
                        'Collect data for Favorites
                        Select Case _topSelectedTabName
                            ' .NET favourites use tblFavoriteWebSites, the same table as the web
                            ' server favourites, and also thread _serverName through the return
                            ' value.
                            Case "Compilation"
                                ' The tab name is the only argument that differs from the web
                                ' server favourites calls. In this call, that label alone
                                ' distinguishes a .NET favourites request from a web server one.
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If
                            Case "Globalization"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If
                            Case "Profile"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If
                            Case "Trust Levels"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If
                            Case "Application Settings"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If
                            Case "Connection Strings "
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If

                            Case "Machine Key"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If

                            Case "Pages and Controls"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If

                            Case "Providers"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If

                            Case "Session State"
                                If _isGroupLevel Then
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, True)
                                Else
                                    ' When both chains reach favourites in one call, only the
                                    ' chain whose Select matches the label makes the call.
                                    ' _serverName is therefore replaced at most once per call.
                                    _serverName = EnumSelectedWebSitesforFavorites(_topSelectedTabName, "tblFavoriteWebSites", _groupName, _serverName, False)
                                End If
                        End Select
                    Else
                        'Collect data for WebSites
                        Select Case _topSelectedTabName
                            ' Plain .NET website collection. Connection Strings matches only with
                            ' the trailing space in its label.
                            Case "Compilation"
                                ' Plain .NET website collection runs with _MDBName selected, the
                                ' store chosen at the top of this branch. The built-in Compilation
                                ' report further down runs the same CollectCompilationData with
                                ' _DotNetMDBName selected.
                                CollectCompilationData()
                            Case "Globalization"
                                CollectGlobalizationData()
                            Case "Profile"
                                CollectProfileData()
                            Case "Trust Levels"
                                CollectTrustData()
                            Case "Application Settings"
                                ' CollectApplicationSettingData and CollectConnectionStringsData
                                ' are reached only from this plain website Select, since the
                                ' built-in lists have no entries for them.
                                CollectApplicationSettingData()
                            Case "Connection Strings "
                                CollectConnectionStringsData()
                            Case "Machine Key"
                                CollectMachineKeyData()
                            Case "Pages and Controls"
                                CollectPagesData()
                            Case "Providers"
                                CollectProviderData()
                            Case "Session State"
                                CollectSessionStateData()
                        End Select

                    End If
                ElseIf _dotNetSetting And TreeviewImageKey = "application" Then
                    'Collect data for Application
                    processStatusUpdater.CanCancel = True
                    ' Applications keep .NET data in _applicationDotNetMDBName, apart from both
                    ' the website store and the web server application store.
                    setMDBPath(_applicationDotNetMDBName, False, False)

                    ' Set before collection so the shared virtual directory collectors run with
                    ' the application flag already in place. Like the web server application
                    ' branch, this one has no comparison or favourites case.
                    _IsApplicationLevel = True


                    ' Application .NET exports read tblApplicationsStandardPowerReports, the table
                    ' the web server application exports use. The query filters only by task and
                    ' server, so the same saved application rows feed both families. The tab name
                    ' decides which collector the loop calls.
                    If ISPowerExport Then
                        Select Case _topSelectedTabName
                            Case "Compilation"
                                ' Compilation is in the export loop's dispatch, which calls
                                ' CollectVirDirCompilationData with each row's site and
                                ' slash-normalised path.
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Globalization"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Profile"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Trust Levels"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Application Settings"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Connection Strings "
                                ' The export loop's dispatch spells this label with the same
                                ' trailing space, so the label passed on matches there as well.
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Machine Key"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Pages and Controls"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Providers"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                            Case "Session State"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblApplicationsStandardPowerReports", "Site Index", "Application Name")
                        End Select
                    Else
                        'Collect data for Application
                        Select Case _topSelectedTabName
                            ' These are the same virtual directory .NET collectors used in the
                            ' virtual directory branch below. They differ only in the store
                            ' selected and in _IsApplicationLevel being True.
                            Case "Compilation"
                                CollectVirDirCompilationData(virtualpath)
                            Case "Globalization"
                                CollectVirDirGlobalizationData(virtualpath)
                            Case "Profile"
                                CollectVirDirProfileData(virtualpath)
                            Case "Trust Levels"
                                CollectVirDirTrustData(virtualpath)
                            Case "Application Settings"
                                CollectVirDirApplicationSetting(virtualpath)
                            Case "Connection Strings "
                                CollectVirDirConnectionStringsData(virtualpath)
                            Case "Machine Key"
                                CollectVirDirMachineKeyData(virtualpath)
                            Case "Pages and Controls"
                                CollectVirDirPagesData(virtualpath)
                            Case "Providers"
                                CollectVirDirProviderData(virtualpath)
                            Case "Session State"
                                CollectVirDirSessionStateData(virtualpath)
                        End Select
                    End If
                ElseIf (TreeviewImageKey = "VirtualDirectory" Or TreeviewImageKey = "Virtual Directories") And _dotNetSetting Then
                    'Collect data for Virtualdirectory
                    processStatusUpdater.CanCancel = True
                    ' The .NET virtual directory pass uses _MDBName, just like the web server
                    ' virtual directory pass.
                    setMDBPath(_MDBName, False, False)

                    ' Virtual directory .NET export reads the same tblVirDirStandardPowerReports
                    ' rows as the web server virtual directory export, for the current task and
                    ' server. One saved directory list therefore feeds both families.
                    If ISPowerExport Then
                        Select Case _topSelectedTabName
                            Case "Compilation"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Globalization"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Profile"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Trust Levels"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Application Settings"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Connection Strings "
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Machine Key"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Pages and Controls"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Providers"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                            Case "Session State"
                                EnumSelectedVirtualdirectoriesforPowerExport(_topSelectedTabName, "tblVirDirStandardPowerReports", "Site Index", "Virtual Directory Name")
                        End Select
                    ElseIf IsComparisonReports Then
                        ' Built for .NET virtual directory comparison. As in the other comparison
                        ' branches, it stays in the field while the Select below runs and is
                        ' cleared after it on the normal path.
                        _instReportGenerator = New Pelvera.ReportViewer.Manager.Main(Pelvera.ARKIIS.Common.Product.FullName, Pelvera.ARKIIS.Common.Product.Version, Pelvera.ARKIIS.Common.Product.ShortName, Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath(), Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.ErrorLogFile, False, Pelvera.ARKIIS.Common.Product.EvalMessage, 10, False, False, False, False)
                        ' The ten .NET labels again. The virtual directory comparison method
                        ' receives them unchanged, along with the BaselineVirtualDirectory and
                        ' CompareVirtualDirectory selections.
                        Select Case _topSelectedTabName
                            Case "Compilation"
                                If _isWholeIISServerComparison Then
                                    ' Uses the virtual directory comparison method with False,
                                    ' True as the last two flags, the .NET pattern. The
                                    ' per-directory form below switches the store between the
                                    ' baseline and compare calls.
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    ' Baseline call under the baseline store variant, with empty
                                    ' server names because this is not a whole-server run.
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    ' Compare call under the compare store variant. The store
                                    ' stays on that variant after the case, until the next
                                    ' setMDBPath call.
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", False, True)
                                End If

                            Case "Globalization"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", False, True)
                                End If

                            Case "Profile"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", False, True)
                                End If

                            Case "Trust Levels"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", False, True)
                                End If

                            Case "Application Settings"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", False, True)
                                End If

                            Case "Connection Strings "
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", False, True)
                                End If

                            Case "Machine Key"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", False, True)
                                End If

                            Case "Pages and Controls"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", False, True)
                                End If

                            Case "Providers"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", False, True)
                                End If

                            Case "Session State"
                                If _isWholeIISServerComparison Then
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, True, _referenceServerName, _compareServerName, False, True)
                                Else
                                    setMDBPath(_MDBName, True, False)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, BaselineVirtualDirectory, True, False, False, "", "", False, True)
                                    setMDBPath(_MDBName, False, True)
                                    EnumSelectedVirtualDirectoriesforComparisonReports(_topSelectedTabName, CompareVirtualDirectory, False, True, False, "", "", False, True)
                                End If
                        End Select
                        ' Releases the .NET virtual directory comparison generator. It is skipped
                        ' if an enumeration throws.
                        _instReportGenerator = Nothing
                    Else
                        'Collect data for Virtualdirectory
                        Select Case _topSelectedTabName
                            ' Plain .NET virtual directory collection with the selected website
                            ' ID. An unlisted tab collects nothing.
                            Case "Compilation"
                                ' Same collector as the application .NET branch. Here the store is
                                ' _MDBName and _IsApplicationLevel is False, and those two
                                ' differences are what separate this output from the application
                                ' pass.
                                CollectVirDirCompilationData(virtualpath)
                            Case "Globalization"
                                CollectVirDirGlobalizationData(virtualpath)
                            Case "Profile"
                                CollectVirDirProfileData(virtualpath)
                            Case "Trust Levels"
                                CollectVirDirTrustData(virtualpath)
                            Case "Application Settings"
                                CollectVirDirApplicationSetting(virtualpath)
                            Case "Connection Strings "
                                CollectVirDirConnectionStringsData(virtualpath)
                            Case "Machine Key"
                                CollectVirDirMachineKeyData(virtualpath)
                            Case "Pages and Controls"
                                CollectVirDirPagesData(virtualpath)
                            Case "Providers"
                                CollectVirDirProviderData(virtualpath)
                            Case "Session State"
                                CollectVirDirSessionStateData(virtualpath)
                        End Select
                    End If
                End If

            Else
                'Colleact data for Builtin reports

                processStatusUpdater.CanCancel = True

                ' Power export for built-in reports. Each case selects its store first and then
                ' enumerates into a built-in export table. A tab name outside these lists selects
                ' no store and exports nothing.
                If ISPowerExport Then

                    ' BuiltinReportsTabName picks the case here, not _topSelectedTabName. Each
                    ' Case lists several labels separated by commas so one body serves them all.
                    ' The store is chosen inside each case, so an unmatched label leaves whatever
                    ' store an earlier run selected.
                    Select Case BuiltinReportsTabName
                        ' Web server website tabs, ApplicationPool and WebSiteSize all read from
                        ' _webSiteMDBName. Moving a tab between these groups changes which store
                        ' it reads.
                        Case "General", "ApplicationPool", "Handler Mappings", "ASP", "HTTP Response Headers", "Authentication", "Default Documents", "CGI", "Directory Browsing", "WebSiteSize"
                            ' Ten labels share this body. ApplicationPool and WebSiteSize are
                            ' among them, although neither appears among the standard website
                            ' tabs.
                            setMDBPath(_webSiteMDBName, False, False)
                            ' Built-in website exports go to tblWebsitesBuiltinPowerReports, apart
                            ' from the standard export table, tblWebsitesStandardPowerReports.
                            EnumSelectedWebSitesforPowerExport(BuiltinReportsTabName, "tblWebsitesBuiltinPowerReports", "Web Site Name")
                        ' The built-in .NET list has no Application Settings or Connection Strings
                        ' entries, so those built-in tab names match no case.
                        Case "Compilation", "Globalization", "Trust Levels", "Profile", "Machine Key", "Pages and Controls", "Providers", "Session State"
                            ' Built-in .NET exports still go through the website export method and
                            ' the built-in website table. Only the store differs from the web
                            ' server built-in group.
                            setMDBPath(_DotNetMDBName, False, False)
                            EnumSelectedWebSitesforPowerExport(BuiltinReportsTabName, "tblWebsitesBuiltinPowerReports", "Web Site Name")

                        Case "VirHandler Mappings", "VirASP", "VirHTTP Response Headers", "VirAuthentication", "VirDefault Documents", "VirCGI", "VirDirectory Browsing", "VirtualDirectorySize"
                            ' The Vir labels keep their prefix when passed to the export loop,
                            ' whose dispatch has its own Vir cases. VirtualDirectorySize reaches
                            ' CollectVirtualDirectorySize there, a collector no other route in
                            ' this method calls.
                            setMDBPath(_webSiteVirDirMDBName, False, False)
                            ' Built-in virtual directory exports go to
                            ' tblVirDirBuiltinPowerReports, keyed by Site Index and Virtual
                            ' Directory Name.
                            EnumSelectedVirtualdirectoriesforPowerExport(BuiltinReportsTabName, "tblVirDirBuiltinPowerReports", "Site Index", "Virtual Directory Name")
                        ' The virtual directory .NET tabs share _DotNetMDBName with the website
                        ' .NET tabs. Only the virtual directory web server tabs have a separate
                        ' store, _webSiteVirDirMDBName.
                        Case "VirCompilation", "VirGlobalization", "VirTrust Levels", "VirProfile", "VirMachine Key", "VirPages and Controls", "VirProviders", "VirSession State"
                            ' All eight Vir .NET labels appear in the export loop's dispatch, each
                            ' mapped to the same collector as its unprefixed .NET name. For
                            ' example, VirCompilation calls CollectVirDirCompilationData with the
                            ' row's site and path.
                            setMDBPath(_DotNetMDBName, False, False)
                            EnumSelectedVirtualdirectoriesforPowerExport(BuiltinReportsTabName, "tblVirDirBuiltinPowerReports", "Site Index", "Virtual Directory Name")
                    End Select
                Else
                    ' Each case selects its store immediately before collecting, so the store
                    ' always matches the report. A tab name not listed selects nothing and
                    ' collects nothing.
                    Select Case BuiltinReportsTabName
                        ' In plain built-in collection each label has its own case, so the store
                        ' selection is repeated in every body rather than grouped as in the export
                        ' Select above.
                        Case "General"
                            setMDBPath(_webSiteMDBName, False, False)
                            CollectWebSitesGeneralData()
                        ' ApplicationPool runs the same collector as General, with the same store.
                        Case "ApplicationPool"
                            setMDBPath(_webSiteMDBName, False, False)
                            CollectWebSitesGeneralData()
                        Case "Handler Mappings"
                            ' The built-in Handler Mappings report uses CollectHandlerMappingData,
                            ' the collector the standard website tab uses. The two routes differ
                            ' only in the store selected beforehand.
                            setMDBPath(_webSiteMDBName, False, False)
                            CollectHandlerMappingData()
                        Case "ASP"
                            setMDBPath(_webSiteMDBName, False, False)
                            CollectASPData()
                        Case "HTTP Response Headers"
                            setMDBPath(_webSiteMDBName, False, False)
                            CollectHTTPHeadersData()
                        Case "Authentication"
                            setMDBPath(_webSiteMDBName, False, False)
                            CollectAuthenticationData()
                        Case "Default Documents"
                            setMDBPath(_webSiteMDBName, False, False)

                            CollectDefaultDocumentData()
                        Case "CGI"
                            setMDBPath(_webSiteMDBName, False, False)
                            CollectCGIData()
                        Case "Directory Browsing"
                            setMDBPath(_webSiteMDBName, False, False)
                            CollectDirectoryBrowsingData()
                        ' WebSiteSize exists only among the built-in reports. No standard website
                        ' tab calls CollectWebSiteSize.
                        Case "WebSiteSize"
                            setMDBPath(_webSiteMDBName, False, False)
                            CollectWebSiteSize()
                        Case "Compilation"
                            setMDBPath(_DotNetMDBName, False, False)
                            ' Same collector as the standard .NET website Compilation tab, but
                            ' here it runs with _DotNetMDBName selected rather than _MDBName.
                            CollectCompilationData()
                        Case "Globalization"
                            setMDBPath(_DotNetMDBName, False, False)
                            CollectGlobalizationData()
                        Case "Trust Levels"
                            setMDBPath(_DotNetMDBName, False, False)
                            CollectTrustData()
                        Case "Profile"
                            setMDBPath(_DotNetMDBName, False, False)
                            CollectProfileData()
                        Case "Machine Key"
                            setMDBPath(_DotNetMDBName, False, False)
                            CollectMachineKeyData()
                        Case "Pages and Controls"
                            setMDBPath(_DotNetMDBName, False, False)
                            CollectPagesData()
                        Case "Providers"
                            setMDBPath(_DotNetMDBName, False, False)
                            CollectProviderData()
                        Case "Session State"
                            setMDBPath(_DotNetMDBName, False, False)
                            CollectSessionStateData()

                        ' Built-in virtual directory reports don't call the per-directory
                        ' collectors. They all go through EnumWebSitesforBuiltinReports with the
                        ' full tab name, Vir prefix included. Only the store selected just before
                        ' each call differs between the groups.
                        Case "VirHandler Mappings"
                            ' Each Vir web server case selects _webSiteVirDirMDBName immediately
                            ' before the call. The two lines depend on their order: swapped, the
                            ' enumeration would run against whatever store was selected before.
                            setMDBPath(_webSiteVirDirMDBName, False, False)
                            ' The export route calls CollectVirDirHandlerMappingData once per
                            ' saved row. This route instead hands the prefixed label to
                            ' EnumWebSitesforBuiltinReports and leaves the choice of directories
                            ' to it.
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        Case "VirASP"
                            setMDBPath(_webSiteVirDirMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        Case "VirHTTP Response Headers"
                            setMDBPath(_webSiteVirDirMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        Case "VirAuthentication"
                            setMDBPath(_webSiteVirDirMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)

                        Case "VirDefault Documents"
                            setMDBPath(_webSiteVirDirMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)

                        Case "VirCGI"
                            setMDBPath(_webSiteVirDirMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        Case "VirDirectory Browsing"
                            setMDBPath(_webSiteVirDirMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        ' VirtualDirectorySize uses the virtual directory web server store, like
                        ' the other Vir web server tabs.
                        Case "VirtualDirectorySize"
                            setMDBPath(_webSiteVirDirMDBName, False, False)
                            ' VirtualDirectorySize goes through EnumWebSitesforBuiltinReports
                            ' here. In export mode it reaches CollectVirtualDirectorySize through
                            ' the export loop instead.
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        ' From here on, the Vir .NET tabs switch to _DotNetMDBName, the store the
                        ' website .NET built-in tabs also use.
                        Case "VirCompilation"
                            ' VirCompilation switches the store to _DotNetMDBName. A run for
                            ' VirCompilation after one for VirCGI therefore changes store, even
                            ' though both call the same enumeration method.
                            setMDBPath(_DotNetMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        Case "VirGlobalization"
                            setMDBPath(_DotNetMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        Case "VirTrust Levels"
                            setMDBPath(_DotNetMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        Case "VirProfile"
                            setMDBPath(_DotNetMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        Case "VirMachine Key"
                            setMDBPath(_DotNetMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        Case "VirPages and Controls"
                            setMDBPath(_DotNetMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        Case "VirProviders"
                            setMDBPath(_DotNetMDBName, False, False)
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                        Case "VirSession State"
                            setMDBPath(_DotNetMDBName, False, False)
                            ' VirSession State ends the list. Any other label, for example an
                            ' unprefixed Application Settings, matches nothing here and selects no
                            ' store.
                            EnumWebSitesforBuiltinReports(BuiltinReportsTabName)
                    End Select
                End If
            End If

        Catch ex As Exception
            ' Only the message is logged, under the WebSites source with this method's name.
            ' Because the exception isn't rethrown, the status updater sees the run end normally.
            ' Any work done before the failure, including a store switch, stays in effect.
            Pelvera.Office.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("WebSites", "processStatusUpdater_ProcessStart", ex.Message)
        End Try
    End Sub

End Class
