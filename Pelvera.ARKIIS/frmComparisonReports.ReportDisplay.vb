' Turns the checked leaves of the comparison report tree into report tabs that compare baseline
' and compare data for web sites or virtual directories. EnumerateReportsTabs walks the tree
' recursively and picks checked leaf nodes according to the selected scope radio button. It passes
' each leaf's full path to CollectDataFromCommon, which splits it into category, sub-category, top
' tab and bottom tab. DisplayWebSiteReports then sets up a new UIManagement.Common object with the
' data folders, server names and selected collections, looks up the tab's table and asks it to
' render onto this form; virtual directory categories go to DisplayVirDirectoryReports, which does
' the same with virtual directory collections. The form fields _parentNode and _isbottomTab carry
' deduplication state from leaf to leaf, and IsCancelComparisonReports is copied back from each
' Common object so the walk stops once a display reports cancellation.
Imports Pelvera.Office.Application.Logging
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement


Partial Public Class frmComparisonReports
    Inherits System.Windows.Forms.Form
    Implements System.Collections.IComparer

    ''' <summary>
    ''' Visits every node below tvwCommon depth-first and recurses into each child whether or not it
    ''' is checked, so checked leaves at any depth are found. Errors are written to the error log
    ''' and not rethrown. Because each recursive call has its own Try, an error deep in the tree
    ''' ends only that level's loop, and the caller's loop goes on with its next sibling.
    ''' </summary>
    Private Function EnumerateReportsTabs(ByVal tvwCommon As System.Windows.Forms.TreeNode, ByVal reportType As String) As Boolean

        Dim strWebSiteRef As String = String.Empty
        Try
            ' The four scope branches share the same leaf and deduplication logic. They differ in
            ' the _isWholeIISServer value they set and, for whole server scope, in requiring that
            ' both the baseline and compare collections are non-empty.
            If rdoWebSites.Checked = True Then
                _isWholeIISServer = False

                For Each child As System.Windows.Forms.TreeNode In tvwCommon.Nodes
                    ' Checked before each child, so a cancellation raised by a display call stops
                    ' this level. Because the flag is a shared field, every enclosing recursion
                    ' level also stops at its next iteration.
                    If IsCancelComparisonReports = True Then
                        Exit For
                    End If
                    ' Only nodes whose ImageKey is Check go further; an Uncheck node passes the
                    ' outer test but not the inner one, and any other image key is skipped. In
                    ' every case the recursion at the end of the loop still runs.
                    If child.ImageKey = "Check" Or child.ImageKey = "Uncheck" Then
                        If child.ImageKey = "Check" Then
                            ' Only leaves produce reports; parent nodes are reached solely through
                            ' the recursion.
                            If child.Nodes.Count = 0 Then
                                'To avoid dublication in lower tabs for the child nodes which has same parent

                                If Not (((child.Parent.Text = "Web Site Settings") Or (child.Parent.Text = "ASP.NET Settings"))) Then
                                    ' Leaves under any parent other than the two settings nodes
                                    ' are grouped by parent text. The first leaf seen for a parent
                                    ' opens the report, and a later leaf whose parent equals the
                                    ' remembered one sets _isbottomTab and is skipped. For
                                    ' example, checked leaves P\a, P\b and Q\c open reports for a
                                    ' and c only. The test is only against the parent remembered
                                    ' from the previous reporting leaf, and because these are form
                                    ' fields that memory also carries over from one traversal to
                                    ' the next.
                                    If _parentNode = String.Empty Then
                                        _isbottomTab = False
                                        _parentNode = child.Parent.Text

                                    Else
                                        If _parentNode = child.Parent.Text Then
                                            _isbottomTab = True
                                        Else
                                            _isbottomTab = False
                                            _parentNode = child.Parent.Text
                                        End If
                                    End If
                                Else
                                    ' Leaves directly under Web Site Settings or ASP.NET Settings
                                    ' are never skipped. They also clear the remembered parent, so
                                    ' the next leaf elsewhere always opens a report.
                                    _isbottomTab = False
                                    _parentNode = String.Empty
                                End If

                                ' CollectDataFromCommon receives the node's FullPath, which is the
                                ' node texts joined by the tree's path separator, and splits it on
                                ' backslash.
                                If _isbottomTab = False Then
                                    CollectDataFromCommon(reportType, child.FullPath) 'This fuinction is for to open reports from common report view
                                End If
                            End If
                        End If
                    End If
                    ' Runs for every child, checked or not, after any report for that child has
                    ' been opened.
                    EnumerateReportsTabs(child, reportType)

                Next
            ElseIf rdoVirtualDirectory.Checked = True Then
                ' Same walk as the web site branch; the category segment at the start of each path
                ' later decides whether site or virtual directory displays run.
                _isWholeIISServer = False
                For Each child As System.Windows.Forms.TreeNode In tvwCommon.Nodes
                    If IsCancelComparisonReports = True Then
                        Exit For
                    End If
                    If child.ImageKey = "Check" Or child.ImageKey = "Uncheck" Then
                        If child.ImageKey = "Check" Then
                            If child.Nodes.Count = 0 Then
                                'To avoid dublication in lower tabs for the child nodes which has same parent

                                If Not (((child.Parent.Text = "Web Site Settings") Or (child.Parent.Text = "ASP.NET Settings"))) Then
                                    If _parentNode = String.Empty Then
                                        _isbottomTab = False
                                        _parentNode = child.Parent.Text

                                    Else
                                        If _parentNode = child.Parent.Text Then
                                            _isbottomTab = True
                                        Else
                                            _isbottomTab = False
                                            _parentNode = child.Parent.Text
                                        End If
                                    End If
                                Else
                                    _isbottomTab = False
                                    _parentNode = String.Empty
                                End If

                                If _isbottomTab = False Then
                                    CollectDataFromCommon(reportType, child.FullPath) 'This fuinction is for to open reports from common report view
                                End If
                            End If
                        End If
                    End If
                    EnumerateReportsTabs(child, reportType)

                Next
            ElseIf rdoWholeServer.Checked = True Then
                ' Whole server scope sets the flag that is later copied onto each Common object as
                ' _isWholeIISServerComparison. If neither IsWebsiteforWholeIISServer nor
                ' IsVirDirForWholeIISServer is set, no node is visited.
                _isWholeIISServer = True
                If IsWebsiteforWholeIISServer = True Then
                    For Each child As System.Windows.Forms.TreeNode In tvwCommon.Nodes
                        If IsCancelComparisonReports = True Then
                            Exit For
                        End If
                        If child.ImageKey = "Check" Or child.ImageKey = "Uncheck" Then
                            If child.ImageKey = "Check" Then
                                If child.Nodes.Count = 0 Then
                                    'To avoid dublication in lower tabs for the child nodes which has same parent

                                    If Not (((child.Parent.Text = "Web Site Settings") Or (child.Parent.Text = "ASP.NET Settings"))) Then
                                        If _parentNode = String.Empty Then
                                            _isbottomTab = False
                                            _parentNode = child.Parent.Text

                                        Else
                                            If _parentNode = child.Parent.Text Then
                                                _isbottomTab = True
                                            Else
                                                _isbottomTab = False
                                                _parentNode = child.Parent.Text
                                            End If
                                        End If
                                    Else
                                        _isbottomTab = False
                                        _parentNode = String.Empty
                                    End If


                                    If _isbottomTab = False Then
                                        ' A leaf opens a report here only when both the baseline
                                        ' and compare site collections hold items. The
                                        ' deduplication state above still advances even when the
                                        ' report is not opened.
                                        If (objCommonBaselineSite.Count <> 0 And objCommonCompareSite.Count <> 0) Then

                                            CollectDataFromCommon(reportType, child.FullPath) 'This fuinction is for to open reports from common report view
                                        End If

                                    End If
                                End If
                            End If
                        End If
                        EnumerateReportsTabs(child, reportType)

                    Next
                ElseIf IsVirDirForWholeIISServer = True Then

                    ' Virtual directory form of the whole server walk, gated on both virtual
                    ' directory collections instead of the site collections.
                    For Each child As System.Windows.Forms.TreeNode In tvwCommon.Nodes
                        If IsCancelComparisonReports = True Then
                            Exit For
                        End If
                        If child.ImageKey = "Check" Or child.ImageKey = "Uncheck" Then
                            If child.ImageKey = "Check" Then
                                If child.Nodes.Count = 0 Then
                                    'To avoid dublication in lower tabs for the child nodes which has same parent

                                    If Not (((child.Parent.Text = "Web Site Settings") Or (child.Parent.Text = "ASP.NET Settings"))) Then
                                        If _parentNode = String.Empty Then
                                            _isbottomTab = False
                                            _parentNode = child.Parent.Text

                                        Else
                                            If _parentNode = child.Parent.Text Then
                                                _isbottomTab = True
                                            Else
                                                _isbottomTab = False
                                                _parentNode = child.Parent.Text
                                            End If
                                        End If
                                    Else
                                        _isbottomTab = False
                                        _parentNode = String.Empty
                                    End If


                                    If _isbottomTab = False Then
                                        If (objCommonBaselineVirDir.Count <> 0 And objCommonCompareSiteVirDir.Count <> 0) Then

                                            CollectDataFromCommon(reportType, child.FullPath) 'This fuinction is for to open reports from common report view
                                        End If

                                    End If
                                End If
                            End If
                        End If
                        EnumerateReportsTabs(child, reportType)

                    Next
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Handles only the two known report categories, and only paths that contain at least one
    ''' backslash; anything else does nothing.
    ''' </summary>
    Private Function CollectDataFromCommon(ByVal reportType As String, ByVal reportName As String) As Boolean
        Dim TopTabName As String
        Dim OutNodeArrCount As Integer
        Dim path() As String
        Dim nodeFromReg As String = String.Empty
        TopTabName = String.Empty
        OutNodeArrCount = 0
        Dim nodeFromReg2, RegData As String
        RegData = String.Empty
        nodeFromReg2 = String.Empty

        Try

            ' Trim makes the category test ignore surrounding spaces.
            If Trim(reportType) = "Web Sites Reports" Or Trim(reportType) = "Virtual Directories Reports" Then

                ' Cleared for both handled categories before the path is checked, so it changes
                ' even when the path has no backslash.
                BuiltinReportType = False
                If reportName.Contains("\") Then

                    ' UBound is the last index, one less than the segment count. Example: Web
                    ' Sites Reports\ASP.NET Settings\T\B gives UBound 3, so RegData is the
                    ' category, nodeFromReg2 the sub-category, nodeFromReg is T and TopTabName is
                    ' B. A leaf directly under a settings node, such as Web Sites Reports\Web Site
                    ' Settings\T, gives UBound 2 and leaves TopTabName empty.
                    path = Split(reportName, "\")

                    OutNodeArrCount = UBound(path)
                    ' A path with more than four segments matches no case, so every part stays
                    ' empty and the display call that follows matches no category.
                    If OutNodeArrCount = 3 Then
                        TopTabName = path(3)
                        nodeFromReg = path(2)
                        nodeFromReg2 = path(1)
                        RegData = path(0)
                    ElseIf OutNodeArrCount = 2 Then
                        nodeFromReg = path(2)
                        nodeFromReg2 = path(1)
                        RegData = path(0)

                    ElseIf OutNodeArrCount = 1 Then
                        nodeFromReg2 = path(1)
                        RegData = path(0)

                    ElseIf OutNodeArrCount = 0 Then
                        RegData = path(0)

                    End If

                    ' The argument order maps path(2) to topTabName and path(3) to bottomTabName
                    ' of DisplayWebSiteReports, so the local named TopTabName actually carries the
                    ' bottom tab.
                    DisplayWebSiteReports(RegData, nodeFromReg2, nodeFromReg, TopTabName) '-->DisplayReports loads the report for the selected tab either from Grid menu or By selecting From Tree
                End If

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds a new UIManagement.Common for one tab, fills it with the comparison state held by the
    ''' form, resolves the database table for the tab and asks it to render onto this form. Virtual
    ''' directory categories are forwarded unchanged. Any other category and sub-category pair only
    ''' sets the data folder paths.
    ''' </summary>
    Private Sub DisplayWebSiteReports(ByVal reportCategory As String, ByVal reportSubCategory As String, ByVal topTabName As String, ByVal bottomTabName As String)

        Dim CommonObj As New UIManagement.Common
        Dim AppPoolCommonObj As New ApplicationPoolCommon
        Dim dbOps As New DataBase()
        Dim dbFileName As String
        Dim TableName, TableName2 As String
        Dim nonForXpNet, xpSettingBool, sitesBool, appPool As Boolean
        Dim ServerName As String = String.Empty
        Dim nonFor2008Table As String = String.Empty
        TableName = String.Empty
        appPool = False
        TableName2 = String.Empty
        dbFileName = String.Empty
        nonForXpNet = False
        xpSettingBool = False
        sitesBool = False

        Try

            'Assigning application path to class level variables so that same will be accessible from all the classes and modules
            CommonObj._applicationPathforComparisonReports = applicationPath
            ' Baseline and compare data are read from fixed subfolders of applicationPath; for
            ' example, D:\Tool gives D:\Tool\Baseline Data and D:\Tool\Compare Data.
            CommonObj._referenceapplicationPathforComparisonReports = applicationPath & "\" & "Baseline Data"
            CommonObj._compareapplicationPathforComparisonReports = applicationPath & "\" & "Compare Data"

            ' sitesBool is set for Web Site Settings and xpSettingBool for ASP.NET Settings. Both
            ' go to GetSelectedProperties with the node name Server, where the virtual directory
            ' path passes VirtualDirectory.
            If reportCategory = "Web Sites Reports" And reportSubCategory = "Web Site Settings" Then
                sitesBool = True : xpSettingBool = False
                ServerName = "Server"
                CommonObj.IsComparisonReports = True
                CommonObj.BaselineWebSite = objCommonBaselineSite
                CommonObj.CompareWebSite = objCommonCompareSite
                CommonObj._isWholeIISServerComparison = _isWholeIISServer
                ' Server names come from the text boxes, trimmed. When the text contains a
                ' backslash, leading backslashes are stripped, so \\HOST becomes HOST while a
                ' backslash later in the text is kept.
                CommonObj._referenceServerName = IIf(txtBaseline.Text.Trim.Contains("\") = True, txtBaseline.Text.Trim.TrimStart(CType("\", Char)), txtBaseline.Text.Trim) 'Value for the baseline and compare tree view in compare filter taking via form
                CommonObj._compareServerName = IIf(txtCompare.Text.Trim.Contains("\") = True, txtCompare.Text.Trim.TrimStart(CType("\", Char)), txtCompare.Text.Trim) 'Value for the baseline and compare tree view in compare filter  taking via form
                CommonObj._timeStampFoler = _timeStampFoler
                CommonObj.GetSelectedProperties(ServerName, sitesBool, xpSettingBool, False, nonFor2008Table, False, "", False)
                ' TableName is passed in empty, and the value it holds after this lookup is the
                ' one the display call receives.
                dbOps.GetTableNameforWebSiteSettings(topTabName, TableName, bottomTabName)
                CommonObj.DisplayWebSitesProperties(Me, _ServerName, topTabName, bottomTabName, mVariables._webSiteMDBName, TableName, Nothing, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible, "")
                ' Copying the cancel flag back is what lets EnumerateReportsTabs stop its walk
                ' after this report. If an exception is thrown first, the form's flag keeps its
                ' earlier value.
                IsCancelComparisonReports = CommonObj.IsCancelComparisonReports

            ElseIf reportCategory = "Web Sites Reports" And reportSubCategory = "ASP.NET Settings" Then
                sitesBool = False : xpSettingBool = True
                ServerName = "Server"
                CommonObj.IsComparisonReports = True
                CommonObj.BaselineWebSite = objCommonBaselineSite
                CommonObj.CompareWebSite = objCommonCompareSite
                CommonObj._isWholeIISServerComparison = _isWholeIISServer
                CommonObj._referenceServerName = IIf(txtBaseline.Text.Trim.Contains("\") = True, txtBaseline.Text.Trim.TrimStart(CType("\", Char)), txtBaseline.Text.Trim) 'Value for the baseline and compare tree view in compare filter taking via form
                CommonObj._compareServerName = IIf(txtCompare.Text.Trim.Contains("\") = True, txtCompare.Text.Trim.TrimStart(CType("\", Char)), txtCompare.Text.Trim) 'Value for the baseline and compare tree view in compare filter taking via form
                CommonObj._timeStampFoler = _timeStampFoler
                CommonObj.GetSelectedProperties(ServerName, sitesBool, xpSettingBool, False, nonFor2008Table, False, "", False)
                ' A trimmed Connection Strings is replaced with the text plus one trailing space
                ' before both the table lookup and the display, so any spacing variant reaches
                ' them in that one exact form.
                If Trim(topTabName) = "Connection Strings" Then
                    topTabName = "Connection Strings "
                End If
                dbOps.GetTableNameforDotNetSettings(topTabName, TableName, bottomTabName)
                CommonObj.DisplayDotNetProperties(Me, _ServerName, topTabName, bottomTabName, mVariables._DotNetMDBName, TableName, Nothing, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
                IsCancelComparisonReports = CommonObj.IsCancelComparisonReports

            ElseIf reportCategory = "Virtual Directories Reports" And reportSubCategory = "Web Site Settings" Then

                ' Both virtual directory sub-categories go to the same routine, which picks its
                ' own branch from reportSubCategory.
                DisplayVirDirectoryReports(reportCategory, reportSubCategory, topTabName, bottomTabName)

            ElseIf reportCategory = "Virtual Directories Reports" And reportSubCategory = "ASP.NET Settings" Then

                DisplayVirDirectoryReports(reportCategory, reportSubCategory, topTabName, bottomTabName)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            CommonObj = Nothing : dbOps = Nothing : AppPoolCommonObj = Nothing
        Finally
            ' Finally also runs after the Catch, so the references are released on both the
            ' success and the error path.
            CommonObj = Nothing : dbOps = Nothing : AppPoolCommonObj = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors DisplayWebSiteReports for virtual directories. It passes the virtual directory
    ''' collections, uses VirtualDirectory as the node name and rebuilds ResultQuery itself after
    ''' rendering.
    ''' </summary>
    Private Sub DisplayVirDirectoryReports(ByVal reportCategory As String, ByVal reportSubCategory As String, ByVal topTabName As String, ByVal bottomTabName As String)
        Dim dbOps As New DataBase()
        Dim CommonObj As New UIManagement.Common
        Dim strTable, dbName As String

        Dim tblAppPool, SiteServer, TableName As String

        TableName = String.Empty
        SiteServer = String.Empty
        tblAppPool = String.Empty
        Dim appPool As Boolean = False
        strTable = "tblVirDirStandardPowerReports" : dbName = "IISGlobalDatabase.mdb"
        Dim nodeName As String
        Dim xpSettingBool As Boolean = True
        Dim sitesBool As Boolean = False
        nodeName = "VirtualDirectory"


        Try

            ' The flags are set opposite to DisplayWebSiteReports but passed to
            ' GetSelectedProperties in swapped order. As a result, the second argument is True for
            ' Web Site Settings and the third for ASP.NET Settings, just as on the site path. If
            ' neither pair matches, the defaults stay, with xpSettingBool True.
            If reportCategory = "Virtual Directories Reports" And reportSubCategory = "Web Site Settings" Then
                xpSettingBool = True
                sitesBool = False
            ElseIf reportCategory = "Virtual Directories Reports" And reportSubCategory = "ASP.NET Settings" Then
                xpSettingBool = False
                sitesBool = True
            End If

            CommonObj._applicationPathforComparisonReports = applicationPath
            CommonObj._referenceapplicationPathforComparisonReports = applicationPath & "\" & "Baseline Data"
            CommonObj._compareapplicationPathforComparisonReports = applicationPath & "\" & "Compare Data"
            ' Only reportSubCategory is tested from here on, because the caller sends only virtual
            ' directory categories.
            If reportSubCategory = "Web Site Settings" Then

                CommonObj.IsComparisonReports = True
                CommonObj._timeStampFoler = _timeStampFoler

                CommonObj.BaselineVirtualDirectory = objCommonBaselineVirDir
                CommonObj.CompareVirtualDirectory = objCommonCompareSiteVirDir
                CommonObj._isWholeIISServerComparison = _isWholeIISServer

                CommonObj._referenceServerName = IIf(txtBaseline.Text.Trim.Contains("\") = True, txtBaseline.Text.Trim.TrimStart(CType("\", Char)), txtBaseline.Text.Trim) 'Value for the baseline and compare tree view in compare filter taking via form
                CommonObj._compareServerName = IIf(txtCompare.Text.Trim.Contains("\") = True, txtCompare.Text.Trim.TrimStart(CType("\", Char)), txtCompare.Text.Trim) 'Value for the baseline and compare tree view in compare filter taking via form


                CommonObj.GetSelectedProperties(nodeName, xpSettingBool, sitesBool, False, tblAppPool, False, "", False)

                dbOps.GetTableNameforVirWebSiteSettings(topTabName, TableName, bottomTabName)

                CommonObj.DisplayWebSitesVirtualDitectories(Me, _ServerName, topTabName, bottomTabName, SiteServer, appPool, mVariables._webSiteVirDirMDBName, TableName, Nothing, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
                ' Overwrites whatever the display left in ResultQuery with a distinct select over
                ' TableNameforSelectedField filtered on [Server name]. For example, table T and
                ' server S give Select distinct * from T where [Server name] = followed by S as
                ' formatted by dbOps.Quotes.
                ResultQuery = "Select distinct * from " & TableNameforSelectedField & " where [Server name] = " & dbOps.Quotes(_ServerName)
            ElseIf reportSubCategory = "ASP.NET Settings" Then
                CommonObj.IsComparisonReports = True
                CommonObj._timeStampFoler = _timeStampFoler
                CommonObj.BaselineVirtualDirectory = objCommonBaselineVirDir
                CommonObj.CompareVirtualDirectory = objCommonCompareSiteVirDir
                CommonObj._isWholeIISServerComparison = _isWholeIISServer
                CommonObj._referenceServerName = IIf(txtBaseline.Text.Trim.Contains("\") = True, txtBaseline.Text.Trim.TrimStart(CType("\", Char)), txtBaseline.Text.Trim) 'Value for the baseline and compare tree view in compare filter taking via form
                CommonObj._compareServerName = IIf(txtCompare.Text.Trim.Contains("\") = True, txtCompare.Text.Trim.TrimStart(CType("\", Char)), txtCompare.Text.Trim) 'Value for the baseline and compare tree view in compare filter taking via form
                CommonObj.GetSelectedProperties(nodeName, xpSettingBool, sitesBool, False, tblAppPool, False, "", False)
                If Trim(topTabName) = "Connection Strings" Then
                    topTabName = "Connection Strings "
                End If
                dbOps.GetTableNameforVirDotNetSettings(topTabName, TableName, bottomTabName)

                ' ASP.NET virtual directory reports use mVariables._DotNetMDBName, the same
                ' database name as site ASP.NET reports, while Web Site Settings uses
                ' _webSiteVirDirMDBName.
                CommonObj.DisplayDotNetVirtualDirectories(Me, _ServerName, topTabName, bottomTabName, SiteServer, appPool, mVariables._DotNetMDBName, TableName, Nothing, CurrentQuery, ResultQuery, TableNameforSelectedField, CurrentDBName, ReportID, RefreshServerName, advancedFilterWhereClause, _BottomTabvisible)
                ResultQuery = "Select distinct * from " & TableNameforSelectedField & " where [Server name] = " & dbOps.Quotes(_ServerName)

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        Finally
            ' This is in Finally, so the cancel flag is copied back even when rendering threw,
            ' unlike the site path, where it is copied only on success.
            IsCancelComparisonReports = CommonObj.IsCancelComparisonReports
            CommonObj = Nothing : dbOps = Nothing
        End Try
    End Sub

End Class
