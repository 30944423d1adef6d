' Builds the comparison between a reference server and a compare server, using IIS data from
' Microsoft.Web.Administration and the Access databases under the application folder. ProcessStart
' runs EnumerateCommonforWebSiteorVitualDirectory, which lists each server's sites into
' referncesite and comparesite (keyed by site ID) and into the excluded-lists tree, then lets
' commonWebSite pair sites by name. Expanding a site in tvwBaselineAndCompare first fills the
' virtual-directory tables for both servers, then replaces the "Loading" placeholder with the
' directories both servers share. Mouse clicks toggle the "Check"/"Uncheck" images that stand in
' for check boxes.
#Region " Imports "

Imports Pelvera.ARKIIS.Common
Imports System
Imports Pelvera.Component.ARKIIS.UIManagement
Imports System.Data.OleDb
Imports Microsoft.Web.Administration
Imports Pelvera.ARKIIS.Reporting
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Security.AccessControl
Imports System.Drawing
Imports Pelvera.Office.Application.Logging
Imports System.Reflection
Imports System.Threading.Thread
Imports Pelvera.Office.Application.UI

#End Region

Partial Public Class frmComparisonReports
    Inherits System.Windows.Forms.Form
    Implements IComparer

    ''' <summary>
    ''' Adds a root node for serverName, then one child per IIS site, and records each site as ID →
    ''' name in dicName. The untyped return is False only if opening the server or an outer step
    ''' throws; it is True even when the database connection fails to open, in which case no sites
    ''' are listed.
    ''' </summary>
    Private Function EnumerateWebSitesForServer(ByVal serverName As String, ByVal dicName As System.Collections.Generic.Dictionary(Of String, String), ByVal processText As String)

      Dim iisCategoryNode As TreeNode
      Dim serverManager As New Microsoft.Web.Administration.ServerManager

      Dim dataBaseName As String
      Dim dataBasePath As String
      Dim mySiteCount As Integer
      Dim webSites As Microsoft.Web.Administration.Site
      Dim objDA As OleDb.OleDbDataAdapter
      Dim siteName As String = String.Empty
      Dim oConnection As OleDbConnection = Nothing

      Dim siteID As String
      Dim objDB As Pelvera.ARKIIS.Common.DataBase

      Dim i As Integer

      webSites = Nothing
      objDB = New Pelvera.ARKIIS.Common.DataBase()
      oConnection = Nothing
      objDA = New OleDb.OleDbDataAdapter

      dataBaseName = "IISGlobalDatabase.mdb"
      dataBasePath = Pelvera.ARKIIS.Common.Product.GetApplicationStartupPath.TrimEnd("\") & "\" & dataBaseName

      Try
        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        EnumerateWebSitesForServer = False
        ' A failure to reach the remote IIS configuration jumps to the outer Catch before the root
        ' node exists, so that server contributes no nodes or dictionary entries.
        serverManager = ServerManager.OpenRemote(serverName)

        mySiteCount = serverManager.Sites.Count

        objViewExcludedLists.tvwExcludedLists.ImageList = imgWebSiteReports
        ' The node key is the server name; site nodes below are added by looking up this key, and
        ' commonWebSite finds the root again the same way.
        Me.objViewExcludedLists.tvwExcludedLists.Nodes.Add(serverName, serverName, "server", "server")

        If objDB.OpenConnection(oConnection, dataBaseName) = True Then

          For i = 0 To serverManager.Sites.Count - 1

            Try
              webSites = serverManager.Sites.Item(i)
              siteName = webSites.Name
              siteID = webSites.Id

              ' Dictionary.Add throws on a repeated site ID; the inner Catch logs it and moves on,
              ' so that site gets no tree node.
              dicName.Add(siteID, siteName)
              ' Every site starts with the "Error" image, keyed by its ID; commonWebSite later
              ' switches it to "Done" only when a site with the same name exists on the other
              ' server.
              iisCategoryNode = Me.objViewExcludedLists.tvwExcludedLists.Nodes.Item(serverName).Nodes.Add(siteID, siteName, "Error", "Error")

              ' A "Loading" child is added only when virtual directories are requested, so the
              ' node shows an expand glyph. With web sites alone the site node stays a leaf.
              If Me.chkWebSites.Checked = True And Me.chkVitualDirectories.Checked = True Then

                iisCategoryNode.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")

              ElseIf Me.chkVitualDirectories.Checked = True Then

                iisCategoryNode.Nodes.Add("Loading", "Loading", "WebSite", "WebSite")

              ElseIf Me.chkWebSites.Checked = True Then
              End If
              ' CancelProcess is expected to raise ProcessCancel, whose handler sets isCanceled
              ' from the user's answer; a "No" lets the loop carry on.
              If processStatusUpdater.IsCancelRequested Then
                processStatusUpdater.CancelProcess()
                If isCanceled = True Then
                  Exit For
                End If
              End If
            Catch ex As Exception
              ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)

            Finally

              ' Runs even when a site fails. Progress uses the zero-based index, so with 4 sites
              ' it reports 0, 25, 50 and 75. siteName still holds the previous site's name if
              ' reading the current one threw.
              processStatusUpdater.OnProcessStatusUpdate("Enumerating " & processText & "'" & siteName & "'", (i / mySiteCount) * 100)
              webSites = Nothing
            End Try

          Next

        End If
        EnumerateWebSitesForServer = True
        objDB.CloseConnection(oConnection)

      Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        EnumerateWebSitesForServer = False

        objDB.CloseConnection(oConnection)
        oConnection = Nothing
        Windows.Forms.Cursor.Current = Cursors.Default
      Finally

        ' Disposing the ServerManager releases the remote configuration connection on both the
        ' success and the failure paths.
        If Not serverManager Is Nothing Then
          serverManager.Dispose()
          serverManager = Nothing
        End If
        objDB = Nothing
        oConnection = Nothing
        objDA = Nothing
        Windows.Forms.Cursor.Current = Cursors.Default
      End Try

    End Function


    ''' <summary>
    ''' Rebuilds the excluded-lists form from scratch and shares this form's site dictionaries with
    ''' it. Both servers must be enumerated before commonWebSite, which matches their dictionaries
    ''' and looks up both root nodes by server name.
    ''' </summary>
    Private Sub EnumerateCommonforWebSiteorVitualDirectory()
      Dim baselinedataBaseName As String
      Dim compareDataBaseName As String
      Dim commonDataBaseName As String

      Dim objDB As New Pelvera.ARKIIS.Common.DataBase

      Try
        baselinedataBaseName = "[tblBaselineWebSites]"
        compareDataBaseName = "[tblCompareWebSites]"
        commonDataBaseName = "[tblCommonWebSites]"
        ' A new form is created on every run, so any state in the previous instance is dropped,
        ' and cmdExcludedFiles_Click shows this one.
        objViewExcludedLists = New frmViewExcludedLists()
        objViewExcludedLists.BaselineServerName = Trim(Me.txtBaseline.Text)
        objViewExcludedLists.CompareServerName = Trim(Me.txtCompare.Text)
        objViewExcludedLists.tvwExcludedLists.Nodes.Clear()

        referncesite.Clear()

        objViewExcludedLists.referncesite.Clear()
        EnumerateWebSitesForServer(Trim(Me.txtBaseline.Text), referncesite, "reference server ")
        ' The view receives the dictionary object itself only after it has been filled; the same
        ' applies to comparesite below.
        objViewExcludedLists.referncesite = referncesite

        comparesite.Clear()
        objViewExcludedLists.comparesite.Clear()
        EnumerateWebSitesForServer(Trim(Me.txtCompare.Text), comparesite, "compare server ")

        objViewExcludedLists.comparesite = comparesite

        ' The header text and node image are chosen by the first flag that is set; if none is set,
        ' both keep their earlier values.
        If IsWebSiteOnly = True Then
          HeaderText = "Web Sites"
          NodeImage = "Uncheck"
        ElseIf IsVirtualDirectoryOnly = True Then
          HeaderText = "Virtual Directories"
          NodeImage = "WebSite"
        ElseIf IsBothWebSiteandVirtualDirectory = True Then
          HeaderText = "Web Sites and Virtual Directories"
          NodeImage = "Uncheck"
        End If
        commonWebSite()

      Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Finally
        objDB = Nothing
      End Try

    End Sub

    ''' <summary>
    ''' Pairs sites by a case-insensitive name match between referncesite and comparesite, comparing
    ''' every pair (n × m). For each match it marks both tree nodes "Done" and records the pair.
    ''' Example: reference {"1": "Default Web Site"} and compare {"3": "default web site"} give
    ''' commonsite {"1": "Default Web Site"}, with node "1" under the reference root and node "3"
    ''' under the compare root marked. An exception, such as a name that occurs twice, goes to the
    ''' single Catch and ends the remaining matching.
    ''' </summary>
    Private Sub commonWebSite()
      Dim baselinerootNode As String
      Dim comparerootNode As String
      Dim baselineserverClassNode As TreeNode
      Dim compareserverClassNode As TreeNode
      Dim siteNode As TreeNode

      Dim para As KeyValuePair(Of String, String)
      Dim para1 As KeyValuePair(Of String, String)
      Try

        commonsite.Clear()
        objViewExcludedLists.commonsite.Clear()
        objtempBaselineSite.Clear()
        objtempCompareSite.Clear()

        baselinerootNode = Trim(Me.txtBaseline.Text)
        comparerootNode = Trim(Me.txtCompare.Text)
        baselineserverClassNode = Me.objViewExcludedLists.tvwExcludedLists.Nodes.Item(baselinerootNode)
        compareserverClassNode = Me.objViewExcludedLists.tvwExcludedLists.Nodes.Item(comparerootNode)

        For Each para In referncesite
          For Each para1 In comparesite
            If LCase(para.Value) = LCase(para1.Value) Then
              ' The entry is keyed by the reference server's site ID; the compare server's ID is
              ' kept only in objtempCompareSite.
              commonsite.Add(para.Key, para.Value)
              siteNode = baselineserverClassNode.Nodes(para.Key)
              siteNode.ImageKey = "Done"
              siteNode.SelectedImageKey = "Done"
              siteNode = compareserverClassNode.Nodes(para1.Key)
              siteNode.ImageKey = "Done"
              siteNode.SelectedImageKey = "Done"
              objtempBaselineSite.Add(para.Key, para.Value)
              objtempCompareSite.Add(para1.Key, para1.Value)

            End If
          Next
        Next

        objViewExcludedLists.commonsite = commonsite

      Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      End Try
    End Sub

    ''' <summary>
    ''' Sets both cancel flags from the user's answer; the site enumeration loop reads isCanceled
    ''' right after requesting cancellation.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
      If MsgBox("Do you want to cancel this operation? ", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
        isCanceled = True
        _isCancelledPreparing = True
      Else
        isCanceled = False
        _isCancelledPreparing = False
      End If


    End Sub
    ''' <summary>
    ''' Arguments are swapped, which gives a descending, case-insensitive order: with "a" and "B",
    ''' "B" sorts first.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

      Dim objCIAlC As New CaseInsensitiveComparer()
      Return objCIAlC.Compare(y, x)

    End Function
    ''' <summary>
    ''' Shows each array element in its own message box, in index order, then writes an empty
    ''' console line.
    ''' </summary>
    Shared Sub PrintIndexAndValues(ByVal myArr() As String)
      Dim i As Integer
      For i = 0 To myArr.Length - 1
        MessageBox.Show(myArr(i))
      Next

      Console.WriteLine()
    End Sub

    ''' <summary>
    ''' Enumeration starts only when _IsCount is False, and it can be cancelled from the status
    ''' updater.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
      If _IsCount = False Then
        processStatusUpdater.CanCancel = True
        EnumerateCommonforWebSiteorVitualDirectory()
      End If

    End Sub
    ''' <summary>
    ''' Moves the mouse pointer 10 pixels right and down and raises the same flag as AfterExpand.
    ''' </summary>
    Private Sub tvwBaselineAndCompare_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBaselineAndCompare.AfterCollapse
      Try
        Windows.Forms.Cursor.Position = New System.Drawing.Point(Windows.Forms.Cursor.Position.X + 10, Windows.Forms.Cursor.Position.Y + 10)
        IsblnExpandActivatedforCompareandBaseline = True

      Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      End Try
    End Sub
    ''' <summary>
    ''' Loads the child virtual directories of an expanded site node, once, while its "Loading"
    ''' placeholder is still present. Both servers' virtual-directory data is made to exist in the
    ''' database before the queries read it.
    ''' </summary>
    Private Sub tvwBaselineAndCompare_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwBaselineAndCompare.AfterExpand
      Dim strBaselineQuery As String
      Dim strCompareQuery As String
      Dim strappendNodeForBaseline As String
      Dim strappendNodeForCompare As String
      Dim cmd As System.Data.OleDb.OleDbCommand
      Dim da As OleDb.OleDbDataAdapter
      Dim newnode As TreeNode
      Dim basenode As TreeNode
      Dim blnShowRedImage As Boolean
      Dim strbaselineSiteName As String
      Dim strCompareSiteName As String
      Dim strbaselineVirtualDirectoryName As String
      Dim strCompareVirtualDirectoryName As String
      Dim vStrComparedatabasePhysicalPath As String

      Dim oConnection As OleDbConnection = Nothing
      Dim strBaselineServerName As String
      Dim strCompareServerName As String
      Dim StrVaseLineDatabasePhysicaPath As String
      Dim dtTableCompare As DataTable
      Dim dtTablebaseLine As DataTable
      Dim i As Integer
      Dim dateRowCompare As DataRow
      Dim dateRowBaseline As DataRow

      Windows.Forms.Cursor.Position = New System.Drawing.Point(Windows.Forms.Cursor.Position.X + 10, Windows.Forms.Cursor.Position.Y + 10)

      ' Mono reports every expansion, by mouse too, with TreeViewAction.Unknown: each one loads.
      IsblnExpandActivatedforCompareandBaseline = True


      Dim objDB As New Pelvera.ARKIIS.Common.DataBase
      Dim vStrBaselinedatabaseName As String

      cmd = Nothing
      da = Nothing

      Dim dsresult As New DataSet

      Try
        _ServerName = Trim(txtBaseline.Text)
        strBaselineServerName = Trim(txtBaseline.Text)
        ' _ServerName is set before each call, so it holds the compare server's name once both
        ' calls return.
        Call EnumerateVirtualDirectoriesforCompareandBaselineServer(Trim(txtBaseline.Text), e.Node, "REFERENCE SERVER")

        _ServerName = Trim(txtCompare.Text)
        strCompareServerName = Trim(txtCompare.Text)
        Call EnumerateVirtualDirectoriesforCompareandBaselineServer(Trim(txtCompare.Text), e.Node, "COMPARE SERVER")
        StrVaseLineDatabasePhysicaPath = applicationPath & "\Baseline Data\WebSiteVirDirData.mdb"
        Me.tvwBaselineAndCompare.SelectedNode = e.Node

        basenode = Me.tvwBaselineAndCompare.SelectedNode
        ' For an expanded node, NextVisibleNode is its first child, so this tests for the
        ' placeholder that EnumerateWebSitesForServer added.
        If tvwBaselineAndCompare.SelectedNode.NextVisibleNode.Text = "Loading" Then

          ' Both queries filter by this node text, so directories are paired across servers by
          ' site name, not by site ID.
          strbaselineSiteName = e.Node.Text

          If tvwBaselineAndCompare.SelectedNode.ImageKey = "WebSite" Or tvwBaselineAndCompare.SelectedNode.ImageKey = "Uncheck" Or tvwBaselineAndCompare.SelectedNode.ImageKey = "Check" Then
            ' A site directly under a server node reads tblVirDirfullInfo; deeper nodes read
            ' tblVirDirInfo.
            If e.Node.Parent.ImageKey = "server" Then
              strBaselineQuery = "select * from " _
            & "tblVirDirfullInfo" _
            & " where " _
            & "[Server name] = " & objDB.Quotes(strBaselineServerName) _
            & " AND [Web Site Name] = " & objDB.Quotes(strbaselineSiteName)

              strCompareQuery = "select * from " _
           & "tblVirDirfullInfo" _
           & " where " _
           & "[Server name] = " & objDB.Quotes(strCompareServerName) _
           & " AND [Web Site Name] = " & objDB.Quotes(strbaselineSiteName)

            Else
              strBaselineQuery = "select * from tblVirDirInfo where [Server name] = " & objDB.Quotes(strBaselineServerName) & " AND [Web Site Name] = " & objDB.Quotes(strbaselineSiteName)
              strCompareQuery = "select * from tblVirDirInfo where [Server name] = " & objDB.Quotes(strCompareServerName) & " AND [Web Site Name] = " & objDB.Quotes(strbaselineSiteName)
            End If

            If objDB.OpenConnection(oConnection, StrVaseLineDatabasePhysicaPath) = True Then
              cmd = New OleDb.OleDbCommand(strBaselineQuery, oConnection)
              da = New OleDb.OleDbDataAdapter(cmd)
              ' Both results go into one DataSet as separate named tables; the DataSet is new for
              ' each expansion, so earlier rows never mix in.
              da.Fill(dsresult, "BaselineTable")

              cmd = New OleDb.OleDbCommand(strCompareQuery, oConnection)
              da = New OleDb.OleDbDataAdapter(cmd)
              da.Fill(dsresult, "CompareTable")


              dtTablebaseLine = dsresult.Tables("BaselineTable")
              dtTableCompare = dsresult.Tables("CompareTable")

              ' Compares column 2 of every reference row with column 2 of every compare row,
              ' ignoring case. Each match adds a child node named by that value and stores the
              ' column 3 value of each side under the node's FullPath.
              For Each dateRowBaseline In dtTablebaseLine.Rows

                Dim strCompareVirDirSitePath As String
                Dim strCompartSiteName As String
                Dim strBaseLineVirDirPath As String
                Dim imgIndex As Integer
                Dim baselineSitePath As String
                Dim compareSitePath As String

                baselineSitePath = dateRowBaseline.Item(1)
                compareSitePath = dateRowBaseline.Item(2)
                strbaselineVirtualDirectoryName = ""
                strCompareVirDirSitePath = dateRowBaseline.Item(2)
                strappendNodeForBaseline = dateRowBaseline.Item(3)

                For Each dateRowCompare In dtTableCompare.Rows

                  strCompartSiteName = dateRowCompare.Item(2)
                  strBaseLineVirDirPath = dateRowCompare.Item(3)
                  baselineSitePath = dateRowCompare.Item(1)
                  compareSitePath = dateRowCompare.Item(2)
                  strCompareVirtualDirectoryName = ""
                  If LCase(strCompareVirDirSitePath) = LCase(strCompartSiteName) Then
                    newnode = basenode.Nodes.Add(strCompareVirDirSitePath, strCompareVirDirSitePath, "Uncheck", "Uncheck")
                    newnode.Tag = imgIndex

                    ' Dictionary.Add throws on a FullPath seen before; the outer Catch then skips
                    ' the remaining rows and the placeholder removal.
                    objtempBaselineVirDir.Add(newnode.FullPath, strappendNodeForBaseline)
                    objtempCompareVirDir.Add(newnode.FullPath, strBaseLineVirDirPath)
                    If chkSelectWebSiteorVirAll.Enabled = False Then
                      chkSelectWebSiteorVirAll.Enabled = True
                    End If
                  End If
                Next


              Next
              objDB.CloseConnection(oConnection)
            End If
          End If
          ' New nodes were appended after the placeholder, so the first visible child is still
          ' "Loading"; removing it prevents a second load on later expansions.
          tvwBaselineAndCompare.SelectedNode.NextVisibleNode.Remove()
          ' With select-all on, a checkable site node and all of its new children are marked
          ' checked.
          If chkSelectWebSiteorVirAll.Checked = True Then
            If basenode.ImageKey = "Check" Or basenode.ImageKey = "Uncheck" Then
              basenode.ImageKey = "Check"
              basenode.SelectedImageKey = "Check"
            End If
            ChangeTreeviewImageKeycheck(basenode)

          End If
        End If

      Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Finally
        cmd = Nothing
        da = Nothing

        If oConnection IsNot Nothing Then
          objDB.CloseConnection(oConnection)
        End If
        objDB = Nothing
        oConnection = Nothing
      End Try
    End Sub
    ''' <summary>
    ''' Finds the site ID for passedNode on the given server by a case-insensitive name search in
    ''' the matching dictionary. If that site has no rows in tblVirDirfullInfo yet,
    ''' EnumVirtualDirectoryfullInfo fills them. If no name matches, siteId stays 0.
    ''' </summary>
    Private Sub EnumerateVirtualDirectoriesforCompareandBaselineServer(ByVal serverName As String, ByVal passedNode As TreeNode, ByVal compareType As String)

      Dim objDB As New Pelvera.ARKIIS.Common.DataBase
      Dim siteId As Integer
      ' Declare the connection variables
      Dim oConnection As OleDb.OleDbConnection = Nothing
      Dim newnode As TreeNode
      Dim newnodeVirDir As TreeNode
      Dim basenode As TreeNode

      Try


        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        If compareType = "REFERENCE SERVER" Then

          For Each para As KeyValuePair(Of String, String) In referncesite
            If LCase(para.Value) = LCase(passedNode.Text) Then
              ' The String key converts implicitly to Integer here.
              siteId = para.Key
              Exit For
            End If
          Next

        ElseIf compareType = "COMPARE SERVER" Then

          For Each para As KeyValuePair(Of String, String) In comparesite
            If LCase(para.Value) = LCase(passedNode.Text) Then
              siteId = para.Key
              Exit For
            End If
          Next

        End If

        Dim baselinedataBaseName As String

        baselinedataBaseName = applicationPath & "\Baseline Data\WebSiteVirDirData.mdb"


        Me.tvwBaselineAndCompare.SelectedNode = passedNode

        basenode = Me.tvwBaselineAndCompare.SelectedNode
        newnodeVirDir = Me.tvwBaselineAndCompare.SelectedNode
        ' The node's Tag holds the site ID of the last server processed; AfterExpand calls the
        ' compare server second, so its ID remains.
        newnodeVirDir.Tag = siteId

        ' These settings point the DataBase helper at the "Baseline Data" folder for the record
        ' count below.
        objDB.IsComparisonReports = True
        objDB.ComparisonReportsPath = applicationPath & "\Baseline Data"

        ' LastNode is "Loading" only while the placeholder is still the node's sole child, so a
        ' loaded site is not enumerated again.
        If (Me.tvwBaselineAndCompare.SelectedNode.ImageKey = "WebSite" Or Me.tvwBaselineAndCompare.SelectedNode.ImageKey = "Uncheck" Or Me.tvwBaselineAndCompare.SelectedNode.ImageKey = "Check") And Me.tvwBaselineAndCompare.SelectedNode.LastNode.Text = "Loading" Then

          If objDB.NumberOfRecords("select count(*) from (select * from tblVirDirfullInfo where [Server name] = " & objDB.Quotes(serverName) & " AND [Site Index]= " & objDB.Quotes(siteId) & ")", mVariables._webSiteVirDirMDBName) = 0 Then

            ' DoEvents lets pending paint messages run first; LockWindowUpdate then stops the tree
            ' from redrawing while nodes are added, and IntPtr.Zero releases the lock.
            System.Windows.Forms.Application.DoEvents()
            LockWindowUpdate(Me.tvwBaselineAndCompare.Handle)

            EnumVirtualDirectoryfullInfo(newnodeVirDir, siteId)

            LockWindowUpdate(IntPtr.Zero)
          End If
        ElseIf Me.tvwBaselineAndCompare.SelectedNode.ImageKey = "Server" And Me.tvwBaselineAndCompare.SelectedNode.LastNode.Text = "Loading" Then
        End If

      Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Windows.Forms.Cursor.Current = Cursors.Default
      Finally
        If oConnection IsNot Nothing Then
          objDB.CloseConnection(oConnection)
        End If
        Windows.Forms.Cursor.Current = Cursors.Default
        objDB = Nothing
        newnodeVirDir = Nothing
        newnode = Nothing
        basenode = Nothing
      End Try

    End Sub
    ''' <summary>
    ''' Shows the excluded-lists form that EnumerateCommonforWebSiteorVitualDirectory built and
    ''' filled; errors are only logged.
    ''' </summary>
    Private Sub cmdExcludedFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExcludedFiles.Click

      Try
        objViewExcludedLists.ShowDialog()

      Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Finally

      End Try
    End Sub
    ''' <summary>
    ''' Handles clicks only on nodes whose image is "Check" or "Uncheck". A node with children
    ''' passes its new state down to them; a leaf asks its checkable parent to recompute its image
    ''' from the children.
    ''' </summary>
    Private Sub tvwBaselineAndCompare_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwBaselineAndCompare.NodeMouseClick
      Dim strQuery As String = String.Empty
      Try

        If e.Node.ImageKey <> "Check" And e.Node.ImageKey <> "Uncheck" Then Exit Sub

        ' This block makes SelectedImageKey equal ImageKey before the toggle; the toggle below
        ' then sets both keys together.
        If e.Node.ImageKey = "Check" Then
          e.Node.ImageKey = "Check"
          e.Node.SelectedImageKey = "Check"
        ElseIf e.Node.ImageKey = "Uncheck" Then
          e.Node.ImageKey = "Uncheck"
          e.Node.SelectedImageKey = "Uncheck"
        End If

        ' Example: clicking a checked leaf sets it to "Uncheck", then
        ' ChangeTreeviewImageKeyForParent updates its parent.
        If e.Node.ImageKey = "Check" Then
          e.Node.ImageKey = "Uncheck"
          e.Node.SelectedImageKey = "Uncheck"
          If e.Node.Nodes.Count <> 0 Then

            ChangeTreeviewImageKeyUncheck(e.Node)
          Else
            If e.Node.Parent.ImageKey = "Check" Or e.Node.Parent.ImageKey = "Uncheck" Then
              ChangeTreeviewImageKeyForParent(e.Node.Parent)
            End If

          End If
        ElseIf e.Node.ImageKey = "Uncheck" Then
          e.Node.ImageKey = "Check"
          e.Node.SelectedImageKey = "Check"
          If e.Node.Nodes.Count <> 0 Then
            ChangeTreeviewImageKeycheck(e.Node)
          Else
            If e.Node.Parent.ImageKey = "Check" Or e.Node.Parent.ImageKey = "Uncheck" Then
              ChangeTreeviewImageKeyForParent(e.Node.Parent)
            End If

          End If
        End If

      Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      End Try
    End Sub
    ''' <summary>
    ''' Fills tblPowerReports from the DBSupport collections the first time, when the table is
    ''' empty, then builds the web site export tree. Returns True on success and the Boolean default
    ''' False when anything throws.
    ''' </summary>
    Private Function ShowWebSiteReports() As Boolean
      Dim strQuery As String
      Dim objDB As New Pelvera.ARKIIS.Common.DataBase
      Dim oConnection As OleDbConnection = Nothing
      Dim cmd As System.Data.OleDb.OleDbCommand = Nothing
      Dim dataBasePath As String = String.Empty
      Dim DBSupport As New DBSupport
      Dim dataBaseName As String = "IISGlobalDatabase.mdb"
      Dim NumberofColumns As Integer = 0
      dataBasePath = Product.GetApplicationStartupPath.TrimEnd("\") & "\" & dataBaseName
      Try
        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        strQuery = "select count(*) from tblPowerReports"

        ' The count runs against IISGlobalDatabase.mdb by name, so seeding happens only while the
        ' table has zero rows and is not repeated on later calls.
        If objDB.NumberOfRecords(strQuery, "IISGlobalDatabase.mdb") = 0 Then
          InsertValues(DBSupport.ReportTypeCollection, DBSupport.WebSiteReportID, DBSupport.WebSiteReportCategory, DBSupport.WebSiteReportSubCategory, DBSupport.WebSiteTopTab, DBSupport.WebSiteBottomTab, DBSupport.WebSiteFieldName, DBSupport.WebSiteReportsDescription, DBSupport.TableName)
        End If

        ShowWebSitePowerExportTreeview()
        ShowWebSiteReports = True

      Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        Windows.Forms.Cursor.Current = Cursors.Default
      Finally
        CloseConnection(oConnection)
        DBSupport = Nothing
        objDB = Nothing
        If cmd IsNot Nothing Then
          cmd = Nothing
        End If
        Windows.Forms.Cursor.Current = Cursors.Default
      End Try
    End Function


  End Class
