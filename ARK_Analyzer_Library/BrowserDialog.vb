' Builds a modal folder browser whose tree of desktop folders, local drives and network domains,
' servers and shares is filled lazily, and whose check boxes pick one reference folder or several
' comparison targets, recorded in a ReportSelectionInfo. Each new node gets a "loading" child.
' Selecting or expanding a node runs LoadMainFormDesktop, which picks an enumerator by the node's
' ImageKey. That enumerator fills the children only while the placeholder is still first, then
' removes it. Load reads the last used path from applicationsettings.xml and expands the tree
' along it, and FormClosing writes the last checked node's path back.
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports Pelvera.Office.Application.Logging
Imports System.IO
Imports System.Data

Public Class BrowserDialog
    '################################################################################
    '*Procedure Name         : New
    '*Arguments              :
    '*Return Arguments       :
    '*Calling method         :
    '*Methods List           : InitializeComponent
    '*Calling Format         : Dim ObjOpenFolderDialog as BrowserDialog
    '*Description            : New constructor Method is Initializes the Browser object.
    '**********************************************************************************
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    '############################################################################################
    '*Procedure Name         : MainFormInitialize
    '*Arguments              : None
    '*Return Arguments       : None
    '*Calling method         : Load
    '*Methods List           : None
    '*Calling Format         : MainFormInitialize()
    '*Description            : Binds Treeview,Listview and Datagrid
    '############################################################################################
    Private Sub MainFormInitialize()

        ' Called from BrowseForFoldersDialog_Load, so DesktopItems is already in FolderTreeView
        ' before the Activated handler expands it.
        Try

            ' The Tag holds the desktop path, but the desktop's children are built by the
            ' parameterless LoadMainFormDesktop, which reads the desktop directory itself rather
            ' than this Tag.
            DesktopItems.Tag = My.Computer.FileSystem.SpecialDirectories.Desktop
            ' This placeholder gets Tag "loading" as well as its text because the parameterless
            ' LoadMainFormDesktop tests FirstNode.Tag, while every other enumerator tests
            ' FirstNode.Text; placeholders added elsewhere through Nodes.Add("loading") carry text
            ' only.
            Dim NodeLoading As New TreeNode("loading")
            NodeLoading.Tag = "loading"
            DesktopItems.Nodes.Add(NodeLoading)
            DesktopItems.Text = "Desktop"
            ' ImageKey "EnumerateDesktop" is the value LoadMainFormDesktop(TreeNode) matches to
            ' route this node to the parameterless overload.
            DesktopItems.ImageKey = "EnumerateDesktop"
            FolderTreeView.Nodes.Add(DesktopItems)

            ContentList.Items.Clear()

        Catch ex As Exception
            ' Failures are logged with the class name prefixed by "ARKAT-", the method name, the
            ' VB Err.Number and the message, and are not rethrown, so the dialog stays open with
            ' whatever part of the tree was built.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub

    '##############################################################################################
    '*Procedure Name         : EnumerateFolder
    '*Arguments              : None
    '*Return Arguments       : None
    '*Calling method         : LoadMainFormDesktop
    '*Methods List           : None
    '*Calling Format         : EnumerateFolder()
    '*Description            : Used to read the contents of the selected folder.
    '##############################################################################################
    Private Sub EnumerateFolder()

        Dim strCurrentLoacation As String = Nothing

        Dim strfilenames As String = Nothing

        Dim strFullFileNames As String = Nothing

        Dim FullFolderName As String = String.Empty

        Dim objnode As TreeNode

        Dim objnode1 As TreeNode

        Dim ObjnewLvt As ListViewItem

        Dim ObjnewlvtFile As ListViewItem

        Try

            ' Works on FolderTreeView.SelectedNode rather than on a parameter; LoadMainFormDesktop
            ' is reached from AfterSelect, so the selected node is the one being loaded.
            If Not (FolderTreeView.SelectedNode Is Nothing) Then

                objnode = FolderTreeView.SelectedNode

                ' Tag is a path string for folder, My Documents and share nodes and a DriveInfo
                ' for drive nodes; DriveInfo.ToString returns the drive name, so a drive node for
                ' D gives "D:\" here.
                strCurrentLoacation = FolderTreeView.SelectedNode.Tag.ToString

                'First enumarate subfolders
                If System.IO.Directory.Exists(strCurrentLoacation) Then

                    ' Children are built only while the placeholder is still the first child, so
                    ' re-selecting a folder that is already loaded adds no duplicate nodes; the
                    ' Else branch only walks the directory.
                    If Not FolderTreeView.SelectedNode.FirstNode Is Nothing AndAlso FolderTreeView.SelectedNode.FirstNode.Text = "loading" Then

                        For Each strsubfoldernames As String In System.IO.Directory.GetDirectories(strCurrentLoacation)
                            strfilenames = strsubfoldernames
                            ObjnewLvt = New ListViewItem

                            ' Both names are compared after ToLower, so "System Volume
                            ' Information" and "RECYCLER" in any letter case are left out of the
                            ' tree.
                            If Not (System.IO.Path.GetFileName(strfilenames).ToLower = "system volume information") Then

                                If Not (System.IO.Path.GetFileName(strfilenames).ToLower = "recycler") Then

                                    ' The child gets no ImageKey, so its empty key routes it back
                                    ' to EnumerateFolder when it is selected; ImageIndex 0 only
                                    ' sets its icon.
                                    objnode1 = objnode.Nodes.Add(System.IO.Path.GetFileName(strfilenames))

                                    ' Expand is called while the child holds only its placeholder,
                                    ' before its own subfolders have been read.
                                    objnode1.Expand()
                                    objnode1.ImageIndex = 0
                                    ' The full path goes in Tag for the next EnumerateFolder call,
                                    ' and the placeholder makes the node expandable until that
                                    ' call removes it.
                                    objnode1.Tag = strfilenames
                                    objnode1.Nodes.Add("loading")

                                End If
                            End If


                        Next
                    Else
                        For Each strsubfoldernames As String In System.IO.Directory.GetDirectories(strCurrentLoacation)
                            strfilenames = strsubfoldernames
                            ObjnewLvt = New ListViewItem

                            If Not (System.IO.Path.GetFileName(strfilenames).ToLower = "system volume information") Then
                                If Not (System.IO.Path.GetFileName(strfilenames).ToLower = "recycler") Then

                                End If
                            End If

                        Next
                    End If

                    If System.IO.Directory.Exists(strCurrentLoacation) Then

                        ' FullFolderName ends up as the last subdirectory path and stays empty
                        ' only when the folder has no subdirectories at all.
                        For Each tempFolderName As String In System.IO.Directory.GetDirectories(strCurrentLoacation)
                            FullFolderName = tempFolderName
                        Next

                        ' Files are listed only for folders without subdirectories: with
                        ' subdirectory C:\Data\A and file C:\Data\x.csv, FullFolderName is
                        ' "C:\Data\A" and x.csv is not shown.
                        If FullFolderName = "" Then
                            ' Enumerate the files in each directory.

                            For Each strfilename As String In System.IO.Directory.GetFiles(strCurrentLoacation)
                                Dim fileExtension As String = String.Empty
                                fileExtension = System.IO.Path.GetExtension(strfilename)

                                ' Only the exact spellings ".csv" and ".CSV" match because the
                                ' comparison is case-sensitive, so "report.Csv" is skipped.
                                If fileExtension = ".csv" Or fileExtension = ".CSV" Then
                                    ObjnewlvtFile = New ListViewItem
                                    ObjnewlvtFile.ImageIndex = 0
                                    ObjnewlvtFile.Text = System.IO.Path.GetFileName(strfilename)
                                    If Not (ContentList.Items.Contains(ObjnewlvtFile)) Then
                                        ContentList.Items.Add(ObjnewlvtFile)
                                    End If

                                End If
                            Next

                        End If
                    End If

                    ' Runs whether or not the file pass ran, so a folder with subdirectories or
                    ' with no CSV files shows a single message item; ContentList was cleared by
                    ' LoadMainFormDesktop before this method was called.
                    If ContentList.Items.Count = 0 Then
                        Dim objnewlist As New ListViewItem
                        objnewlist.Text = "There are no items to show in this view "
                        If Not ContentList.Items.Contains(objnewlist) Then
                            ContentList.Items.Add(objnewlist)
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)

        Finally
            ' The placeholder is removed here even after an exception, so a folder whose
            ' subdirectory read failed keeps no children, and later selections of it take the
            ' non-building branch.
            If Not FolderTreeView.SelectedNode Is Nothing AndAlso Not FolderTreeView.SelectedNode.FirstNode Is Nothing AndAlso FolderTreeView.SelectedNode.FirstNode.Text = "loading" Then
                FolderTreeView.SelectedNode.FirstNode.Remove()
            End If

        End Try


    End Sub

    '########################################################################################################################################
    '*Procedure Name         : EnumerateDrives
    '*Arguments              : Treenode --> object
    '*Return Arguments       : None
    '*Calling method         : LoadMainFormDesktop
    '*Methods List           : None
    '*Calling Format         : EnumerateDrives()
    '*Description            : It enumerates the drives present system
    '########################################################################################################################################
    Private Sub EnumerateDrives(ByVal currentTreeNode As TreeNode)

        Dim objnewLvt As ListViewItem

        Dim objnewLvt1 As ListViewItem

        Try
            Dim DriveName As String = Nothing
            Dim objdriveinfo As DriveInfo = Nothing
            ' GetDrives returns every logical drive, but only those reporting IsReady become
            ' nodes, so, for example, an optical drive with no disc is left out.
            Dim Alldrives() As DriveInfo = System.IO.DriveInfo.GetDrives()
            Dim memNode As TreeNode = Nothing

            ' Assumes the selected node has at least one child; the My Computer node is created
            ' with its placeholder in the parameterless LoadMainFormDesktop.
            If FolderTreeView.SelectedNode.FirstNode.Text = "loading" Then

                For Each objdriveinfo In Alldrives

                    objnewLvt = New ListViewItem

                    If objdriveinfo.IsReady Then

                        ' Mid with start 1 and length 2 keeps the drive letter and colon: a drive
                        ' named "D:\" gives "D:", and with volume label "Backup" the node text
                        ' becomes "Backup(D:)".
                        DriveName = Mid(objdriveinfo.ToString, 1, 2)

                        memNode = currentTreeNode.Nodes.Add(objdriveinfo.VolumeLabel + "(" + DriveName + ")")
                        ' The DriveInfo object itself is stored as Tag, and the node has no
                        ' ImageKey, so selecting it runs EnumerateFolder, which turns the Tag into
                        ' the root path through ToString.
                        memNode.Tag = objdriveinfo
                        memNode.Nodes.Add("loading")

                    End If


                Next
            Else

                For Each objdriveinfo In Alldrives
                    objnewLvt1 = New ListViewItem
                    If objdriveinfo.IsReady Then
                        DriveName = Mid(objdriveinfo.ToString, 1, 2)

                    End If

                Next

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)

        Finally
            If Not FolderTreeView.SelectedNode Is Nothing AndAlso Not FolderTreeView.SelectedNode.FirstNode Is Nothing AndAlso FolderTreeView.SelectedNode.FirstNode.Text = "loading" Then
                FolderTreeView.SelectedNode.FirstNode.Remove()
            End If

        End Try
    End Sub

    '############################################################################################
    '*Procedure Name         : EnumerateServers
    '*Arguments              : CurrentTreeNode - object
    '*Return Arguments       : None
    '*Calling method         : LoadMainFormDesktop
    '*Methods List           : None
    '*Calling Format         : EnumerateServers()
    '*Description            : Used to enumerates various servers present in FolderTreeView
    '**********************************************************************************
    Private Sub EnumerateServers(ByVal CurrentTreeNode As TreeNode)
        Dim blnServerEnumerateFlag As Boolean = False
        Dim objServers As Object = Nothing
        Dim valNextTag As Object = Nothing
        Dim objServerInfo As Object = Nothing
        Dim objCol As Object = Nothing
        Dim curServer As SHARES_SPLib.CSPShares
        Dim intResultCount As Long = 0
        Dim childNode As TreeNode
        Dim ServerCount As Long = 0

        Try
            ' Building runs when the first child is the placeholder or the literal text "server";
            ' the Else branch clears ContentList and repeats the query but adds nothing to the
            ' tree.
            If (FolderTreeView.SelectedNode.FirstNode.Text = "loading" Or FolderTreeView.SelectedNode.FirstNode.Text = "server") Then
                ' Errors from the share library inside this inner Try are swallowed without
                ' logging; only failures outside it, such as a selected node without children,
                ' reach the outer log.
                Try
                    curServer = New SHARES_SPLib.CSPShares
                    ' The node text is the domain name set by EnumerateDomains; the second
                    ' argument is the fixed value 6 converted to SHARES_SPLib.ServerType, and the
                    ' call's return value is iterated as the server list.
                    objServers = curServer.GetServers(CurrentTreeNode.Text, CType(6, SHARES_SPLib.ServerType), objServerInfo, objCol)
                    'the above statement has become a function and not an output parameter

                    For Each objServer In objServers

                        Dim ObjnewLvt1 As New ListViewItem
                        ' This Add overload takes key, text, ImageKey and SelectedImageKey, with
                        ' the server name as both key and text; ImageKey "server" routes a later
                        ' selection to EnumerateShares, which queries shares by this text.
                        childNode = CurrentTreeNode.Nodes.Add(CStr(objServer), CStr(objServer), "server", "server")
                        childNode.Nodes.Add("loading")
                        childNode.ImageKey = "server"
                        childNode.SelectedImageKey = "server"
                        ' Tag is an empty string, so checking a server node records "" in the
                        ' reference or target lists through FolderTreeView_AfterCheck.
                        childNode.Tag = ""
                    Next

                Catch ex As Exception
                End Try
            Else
                ContentList.Items.Clear()
                Try
                    curServer = New SHARES_SPLib.CSPShares
                    objServers = curServer.GetServers(CurrentTreeNode.Text, CType(6, SHARES_SPLib.ServerType), objServerInfo, objCol)
                    'the above statement has become a function and not an output parameter

                    For Each objServer In objServers
                        Dim ObjnewLvt As New ListViewItem

                    Next

                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" + System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            objCol = Nothing
            objServerInfo = Nothing
            objServers = Nothing
            curServer = Nothing
            If Not FolderTreeView.SelectedNode Is Nothing AndAlso Not FolderTreeView.SelectedNode.FirstNode Is Nothing AndAlso FolderTreeView.SelectedNode.FirstNode.Text = "loading" Then
                FolderTreeView.SelectedNode.FirstNode.Remove()
            End If
        End Try

    End Sub

    '############################################################################################
    '*Procedure Name         : EnumerateShares
    '*Arguments              : CurrentTreeNode - object
    '*Return Arguments       : None
    '*Calling method         : LoadMainFormDesktop
    '*Methods List           : None
    '*Calling Format         : EnumerateShares ()
    '*Description            :Used to enumerate the shares associated with the server.
    '**********************************************************************************
    Private Sub EnumerateShares(ByVal CurrentTreeNode As TreeNode)
        Dim objShare As Object = Nothing
        Dim obShareInfo As Object = Nothing
        Dim objCol As Object
        Dim shareNode As TreeNode
        Dim intResultBuff As Integer = 0
        Dim intResultCount As Integer = 0

        Try

            ' As in EnumerateServers, the first child may be either the placeholder or the literal
            ' text "share" for building to run.
            If (FolderTreeView.SelectedNode.FirstNode.Text = "loading" Or FolderTreeView.SelectedNode.FirstNode.Text = "share") Then
                ' Refresh repaints the tree before the share query runs.
                FolderTreeView.Refresh()
                Dim mylistviewitem As New ListViewItem

                Try

                    'Enumerate shares present in the Server
                    objCol = CreateObject("SHARES_SP.CSPShares")
                    ' CreateObject binds late, so GetShares is resolved by name at run time; the
                    ' server name is the node text and 5 is passed as given. The loop below walks
                    ' objShare, which has to be filled by this call through its third argument; if
                    ' it stays Nothing, the For Each throws and the inner Catch logs it.
                    obShareInfo = objCol.GetShares(CurrentTreeNode.Text, 5, objShare)
                    'the above statement has become a function and not an output parameter
                    For Each shareName As Object In objShare
                        shareNode = (CurrentTreeNode.Nodes.Add(CStr(shareName), CStr(shareName), "share", "share"))
                        shareNode.Nodes.Add("loading")
                        ' Tag becomes a UNC path: server "SRV1" and share "Reports" give
                        ' "\\SRV1\Reports". With ImageKey "share", the node falls to the Else case
                        ' of LoadMainFormDesktop and is browsed by EnumerateFolder through that
                        ' path.
                        shareNode.Tag = String.Format("\\{0}\{1}", CurrentTreeNode.Text, shareName)
                    Next

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
                End Try
            Else

                ContentList.Items.Clear()
                Dim mylistviewitem1 As New ListViewItem
                Try
                    objCol = CreateObject("SHARES_SP.CSPShares")
                    obShareInfo = objCol.GetShares(CurrentTreeNode.Text, 5, objShare)
                    'the above statement has become a function and not an output parameter
                    For Each shareName As Object In objShare
                    Next
                Catch ex As Exception
                End Try

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            objShare = Nothing
            obShareInfo = Nothing
            objCol = Nothing
            ' treenode is the class field FolderTreeView_AfterCheck uses to remember the checked
            ' reference node; clearing it here means the next reference check there takes its Is
            ' Nothing branch and unchecks no earlier node.
            treenode = Nothing
            If Not FolderTreeView.SelectedNode Is Nothing AndAlso Not FolderTreeView.SelectedNode.FirstNode Is Nothing AndAlso FolderTreeView.SelectedNode.FirstNode.Text = "loading" Then
                FolderTreeView.SelectedNode.FirstNode.Remove()
            End If
        End Try
    End Sub

    '############################################################################################
    '*Procedure Name         : LoadMainFormDesktop
    '*Arguments              : None
    '*Return Arguments       : None
    '*Calling method         : MainFormInitialize
    '*Methods List           : EnumerateFolder
    '*Calling Format         : LoadMainFormDesktop()
    '*Description            : Used to load the Desktop item with OpenFolderTree .
    '**********************************************************************************
    Private Sub LoadMainFormDesktop()
        Dim CurFolderName As String = Nothing
        Dim MydocsMemNode As String = Nothing
        Dim MydrivesMemNode As New TreeNode
        Dim NetworkMemNode As New TreeNode
        Dim MydocsFNode As New TreeNode
        Dim strCurrentLoacation As TreeNode = Nothing
        Dim objnewlvt As New ListViewItem
        Dim objnewlvt1 As New ListViewItem
        Dim objnewlvt2 As New ListViewItem
        Dim objnewlvt3 As New ListViewItem


        Try
            ' Only the placeholder created by MainFormInitialize carries Tag "loading", so this
            ' builds the Desktop root's children, and only while that placeholder is still first.
            If FolderTreeView.SelectedNode.FirstNode.Tag = "loading" Then
                ' The three-argument Add sets key, text and ImageKey to "My Computer", which
                ' routes a selection to EnumerateDrives; the Tag string is not a path.
                MydrivesMemNode = DesktopItems.Nodes.Add("My Computer", "My Computer", "My Computer")
                MydrivesMemNode.Tag = "My Computer"
                MydrivesMemNode.Nodes.Add("loading")

                'Added Mydocuments to the Desktop as Child nodes
                MydocsFNode = DesktopItems.Nodes.Add("My Documents")
                ' My Documents has no ImageKey, so it is browsed by EnumerateFolder from this Tag,
                ' the user's documents directory.
                MydocsFNode.Tag = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                MydocsFNode.Nodes.Add("loading")

                ' Each top-level folder on the desktop becomes a direct child of Desktop, placed
                ' after My Documents and browsed through EnumerateFolder; files on the desktop are
                ' not added to the tree.
                For Each strFNames As String In System.IO.Directory.GetDirectories(My.Computer.FileSystem.SpecialDirectories.Desktop)
                    CurFolderName = strFNames

                    MydocsFNode = DesktopItems.Nodes.Add(System.IO.Path.GetFileName(strFNames))
                    MydocsFNode.Nodes.Add("loading")
                    MydocsFNode.Tag = strFNames

                Next

                'Added Network to the Desktop as Child nodes
                NetworkMemNode = DesktopItems.Nodes.Add("Entire Network", "Entire Network", "Entire Network")
                ' The ImageKey "Entire Network" routes a selection to EnumerateDomains; this node
                ' is added last, after the desktop folders.
                NetworkMemNode.Tag = "Entire Network"
                NetworkMemNode.Nodes.Add("loading")
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            If Not FolderTreeView.SelectedNode Is Nothing AndAlso Not FolderTreeView.SelectedNode.FirstNode Is Nothing AndAlso FolderTreeView.SelectedNode.FirstNode.Text = "loading" Then
                FolderTreeView.SelectedNode.FirstNode.Remove()
            End If
        End Try

    End Sub

    '############################################################################################
    '*Procedure Name         : LoadMainFormDesktop
    '*Arguments              : treenode - IBackUPOR
    '*Return Arguments       : None
    '*Calling method         : FolderTreeView_Mouse_Click
    '*Methods List           : EnumerateFolder
    '                           EnumerateDrives
    '                           EnumerateServers
    '                           EnumerateDomains
    '                           EnumerateShares
    '*Calling Format         : LoadMainFormDesktop(ByVal treenode As FolderTreeView)
    '*Description            : Loads Folders in the treenode.
    '**********************************************************************************
    Private Sub LoadMainFormDesktop(ByVal selectedTreeNode As TreeNode)
        Try

            ' ContentList is cleared before every dispatch, so the list shows only what the
            ' enumerator for the node just selected adds.
            ContentList.Items.Clear()

            ' The ImageKey set when a node was created decides its enumerator: "" or
            ' "EnumerateFolder" for folders, drives and desktop entries, while any unlisted key
            ' such as "share" also falls through to EnumerateFolder.
            Dim nodeType As String = selectedTreeNode.ImageKey

            If nodeType = "EnumerateFolder" Or nodeType = "" Then
                'Enumerate files present in the selected(Clicked) folder
                EnumerateFolder()
            ElseIf nodeType = "Entire Network" Then
                ' EnumerateDomains is called with its default blnAddTree value.
                EnumerateDomains(selectedTreeNode)
            ElseIf nodeType = "EnumerateDesktop" Then
                'Enumerate Desktop and initialize with the treenode
                LoadMainFormDesktop()
            ElseIf nodeType = "My Computer" Then
                'Enumerate My Computer drives present and initialize with the treenode
                EnumerateDrives(selectedTreeNode)
            ElseIf nodeType = "domain" Then
                'Enumerate servers present in the selected domain
                EnumerateServers(selectedTreeNode)
            ElseIf nodeType = "server" Then
                'Enumerate Shares present in server
                EnumerateShares(selectedTreeNode)
            Else
                'Enumerate files present in the clicked folder
                EnumerateFolder()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub


    '################################################################################
    '*Procedure Name         : EnumerateDomains
    '*Arguments              : CurrentTreeNode as treenode , blnAddTree as boolean
    '*Return Arguments       : None
    '*Calling method         : MainFormInitialize()
    '*Methods List           : None
    '*Calling Format         : EnumerateDomains()
    '*Description            : Used to enumerates the domains present in the system.
    '################################################################################
    Private Sub EnumerateDomains(ByVal currentTreeNode As TreeNode, Optional ByVal blnAddTree As Boolean = True)
        Dim blnDomainEnumerate As Boolean = False
        Dim Domcount As Long = 0
        Dim memNode As TreeNode

        Dim intResultBuff As Long = 0
        Dim intResultCount As Long = 0
        Dim intRetCode As Long = 0
        Dim varDomains As Object = Nothing
        Dim objDomainInfo As Object = Nothing
        Dim curDomain As SHARES_SPLib.CSPShares = Nothing

        Dim mylistviewitem As ListViewItem

        Dim mylistviewitem1 As ListViewItem

        Try

            ' Builds only while the placeholder is first; unlike the server and share enumerators,
            ' there is no second accepted text.
            If FolderTreeView.SelectedNode.FirstNode.Text = "loading" Then

                ' Created through the CSPSharesClass coclass and held in a variable typed as the
                ' CSPShares interface.
                curDomain = New SHARES_SPLib.CSPSharesClass

                ' GetDomains receives intResultBuff and returns the domain list iterated below.
                varDomains = curDomain.GetDomains(intResultBuff)
                Domcount = 0

                intResultCount = intResultBuff

                For Each objdomain In varDomains
                    mylistviewitem = New ListViewItem

                    ' The domain name becomes the node text, which EnumerateServers later passes
                    ' to GetServers; ImageKey "domain" routes a selection there, and Tag "" is
                    ' what gets recorded if the node is checked.
                    memNode = currentTreeNode.Nodes.Add(objdomain)

                    memNode.Nodes.Add("loading")
                    memNode.ImageKey = "domain"
                    memNode.SelectedImageKey = "domain"
                    memNode.Tag = ""

                    Domcount += 1
                Next

            Else

                curDomain = New SHARES_SPLib.CSPSharesClass
                varDomains = curDomain.GetDomains(intResultBuff)

                For Each objdomain In varDomains
                    mylistviewitem1 = New ListViewItem
                    mylistviewitem1.Text = objdomain

                Next

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            varDomains = Nothing
            curDomain = Nothing
            If Not FolderTreeView.SelectedNode Is Nothing AndAlso Not FolderTreeView.SelectedNode.FirstNode Is Nothing AndAlso FolderTreeView.SelectedNode.FirstNode.Text = "loading" Then
                FolderTreeView.SelectedNode.FirstNode.Remove()
            End If
        End Try
    End Sub

    'Private varialbeds
    Private count As Integer = 1

    ''' <summary>
    ''' Set by the OK handler only after its checks pass, and cleared by Cancel; callers read it
    ''' through IsOkBtnClicked to learn how the dialog ended.
    ''' </summary>
    Private _isokBtnClicked As Boolean = False

    ''' <summary>
    ''' Together with objBrowseForFolderInfo, decides whether the Activated handler expands
    ''' strExpandNode again.
    ''' </summary>
    Private _doTreeViewEnumeration As Boolean = False
    Private _referenceBrowserDialog As Boolean = False

    ''' <summary>
    ''' Raw path of the reference folder, set by a reference check or by ExpandTreeView; in
    ''' comparison mode a node whose Tag equals it is refused by BeforeCheck and ignored by
    ''' AfterCheck.
    ''' </summary>
    Private strReferenceFile As String = String.Empty

    ''' <summary>
    ''' Root node of the tree, existing from construction so MainFormInitialize can configure it
    ''' before adding it to FolderTreeView.
    ''' </summary>
    Private DesktopItems As TreeNode = New TreeNode()
    Private desktopEnumerationCount As Long = 0

    ''' <summary>
    ''' Backslash-separated node path to reveal, coming from the settings file in Load or from
    ''' ExpandTreeView; its first token is taken to name the root node.
    ''' </summary>
    Private strExpandNode As String = String.Empty

    ''' <summary>
    ''' Reference folders as Tag strings; the reference-mode branch of AfterCheck keeps the list to
    ''' one entry, and OK accepts the dialog when this list or the target list is non-empty.
    ''' </summary>
    Private listReferenceFolder As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Targets added during this showing of the dialog, so Cancel can remove just those from the
    ''' ReportSelectionInfo; OK clears the list and sets it to Nothing.
    ''' </summary>
    Private listTargetFolder As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Limits the Activated handler's expansion work to the first activation.
    ''' </summary>
    Private isFormActivated As Boolean = False

    ''' <summary>
    ''' False means checks choose the single reference folder; True means checks add and remove
    ''' comparison targets.
    ''' </summary>
    Private objBrowseForFolderInfo As Boolean = False

    ''' <summary>
    ''' Tag of the most recently checked node, exposed through ExportPath.
    ''' </summary>
    Dim strExportFolderPath As String = String.Empty

    ''' <summary>
    ''' Node currently checked as the reference; AfterCheck unchecks it when another node is checked
    ''' in reference mode.
    ''' </summary>
    Dim treenode As TreeNode = Nothing

    ''' <summary>
    ''' Selection record returned to callers; GetReferenceFile and GetTargetFolder are the lists the
    ''' check handlers edit.
    ''' </summary>
    Dim objReportSelectionInfo As New ARK_Data_Management.ReportSelectionInfo

    ''' <summary>
    ''' strFolderPathTokens is the raw split of the expand path, while pathTokens is the filtered
    ''' token list PrintRecursive walks; pathTokens is appended to on each
    ''' SetReferenceFolderInTreeView call and is not cleared.
    ''' </summary>
    Dim strFolderPathTokens() As String
    Dim pathTokens As New List(Of String)

    ''' <summary>
    ''' Most recently checked node; its FullPath is what FormClosing saves as the last used folder.
    ''' </summary>
    Dim lastUsedTreeNode As TreeNode = Nothing

    ''' <summary>
    ''' Becomes True on the first check and is not reset by unchecking, so OK also requires a
    ''' non-empty reference or target list.
    ''' </summary>
    Dim _isFolderSelected As Boolean

    ''' <summary>
    ''' Caption for every message box the dialog shows.
    ''' </summary>
    Dim _productLongName As String = "Ark Analyzer Tool"

#Region "Read/Write Properties"

    Public Property ReportSelectionInfo() As ARK_Data_Management.ReportSelectionInfo
        Get
            ' Returns the same object the check handlers edit, so a caller holding it sees later
            ' changes.
            Return objReportSelectionInfo
        End Get
        Set(ByVal value As ARK_Data_Management.ReportSelectionInfo)
            ' Assigning an object before showing the dialog makes the check handlers edit the
            ' caller's object.
            objReportSelectionInfo = value
        End Set
    End Property

    '###########################################################
    '*Procedure Name					: DoTreeViewEnumeration
    '*Arguments							: None
    '*Return Arguments					: None
    '*Calling method					: None
    '*Calling Format					:
    '*Description               		: Enumerates the treeview desktop nodes recursively.
    '############################################################
    Public Property DoTreeViewEnumeration() As Boolean
        Get
            ' Read only by the Activated handler.
            Return _doTreeViewEnumeration
        End Get
        Set(ByVal value As Boolean)
            _doTreeViewEnumeration = value
        End Set
    End Property
    '#############################################################
    '*Procedure Name					: ReferenceBrowserDialog
    '*Arguments							: None
    '*Return Arguments					: None
    '*Calling method					: None
    '*Calling Format					:
    '*Description               		:
    '############################################################
    Public Property ReferenceBrowserDialog() As Boolean
        Get
            Return _referenceBrowserDialog
        End Get
        Set(ByVal value As Boolean)
            _referenceBrowserDialog = value
        End Set
    End Property

    '###########################################################
    '*Procedure Name					: _referenceFolderList
    '*Arguments							: None
    '*Return Arguments					: None
    '*Calling method					: None
    '*Calling Format					:
    '*Description               		:
    '############################################################
    Public Property _referenceFolderList() As List(Of String)
        Get
            ' Returns the live list rather than a copy; the OK handler reads its Count through
            ' this property.
            Return listReferenceFolder
        End Get
        Set(ByVal value As List(Of String))
            listReferenceFolder = value
        End Set
    End Property

    '###########################################################
    '*Procedure Name					: IsOkBtnClicked
    '*Arguments							: None
    '*Return Arguments					: None
    '*Calling method					: None
    '*Calling Format					:
    '*Description               		:
    '############################################################
    Public Property IsOkBtnClicked() As Boolean
        Get
            Return _isokBtnClicked
        End Get
        Set(ByVal value As Boolean)
            _isokBtnClicked = value
        End Set
    End Property

    '###########################################################
    '*Procedure Name					: BrowseForFolderInfo
    '*Arguments							: None
    '*Return Arguments					: None
    '*Calling method					: None
    '*Calling Format					:
    '*Description               		:
    '############################################################
    Public Property BrowseForFolderInfo() As Boolean
        Get
            ' Set by the caller before showing the dialog to choose reference mode (False) or
            ' comparison mode (True).
            Return objBrowseForFolderInfo
        End Get
        Set(ByVal value As Boolean)
            objBrowseForFolderInfo = value
        End Set
    End Property

#End Region

    '#############################################################################################
    '*Procedure Name         : FolderTreeView_AfterCheck
    '*Arguments              : sender as object , e as TreeViewEventArgs
    '*Return Arguments       : None
    '*Calling method         : 
    '*Methods List           : None
    '*Calling Format         : FolderTreeView_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
    '*Description            : It checks whether the treeview AfterCheck event is called.
    '###########################################################################################
    Private Sub FolderTreeView_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles FolderTreeView.AfterCheck
        ' In reference mode each new check replaces the previous reference. Example: with A
        ' checked, checking B clears both lists and records B, then sets A.Checked to False. That
        ' raises AfterCheck for A, whose unchecked branch sets treenode to Nothing and removes A.
        ' Afterwards treenode becomes B, and B is added to GetReferenceFile.
        If objBrowseForFolderInfo = False Then
            If e.Node.Checked Then
                ' Both lists are emptied before adding, so the reference lists hold only the newly
                ' checked node.
                listReferenceFolder.Clear()
                objReportSelectionInfo.GetReferenceFile.Clear()

                listReferenceFolder.Add(e.Node.Tag.ToString())

                strReferenceFile = e.Node.Tag.ToString()

                'Get the root node and assign it to the 
                If treenode Is Nothing Then
                    treenode = e.Node
                Else
                    ' Unchecking the old node programmatically re-enters this handler for that
                    ' node before the assignment on the next line runs.
                    treenode.Checked = False
                    treenode = e.Node
                End If


                ' treenode is e.Node at this point, so this holds on this branch; GetReferenceFile
                ' receives the path only after the previous node's nested uncheck has run.
                If treenode.Checked Then

                    objReportSelectionInfo.GetReferenceFile.Add(e.Node.Tag.ToString())

                End If

            Else

                treenode = Nothing 'if the node is Nothing then if we select the node
                ' it will not change to auto check

                If objReportSelectionInfo.GetReferenceFile.Contains(e.Node.Tag.ToString()) Then
                    objReportSelectionInfo.GetReferenceFile.Remove(e.Node.Tag.ToString())
                End If

                If listReferenceFolder.Contains(e.Node.Tag.ToString()) Then
                    listReferenceFolder.Remove(e.Node.Tag.ToString())
                End If

            End If
        Else

            ' In comparison mode the reference folder is ignored here; BeforeCheck already refuses
            ' to check it.
            If Not strReferenceFile = e.Node.Tag.ToString Then

                If e.Node.Checked Then

                    ' A target is added to both lists only when it is new, so listTargetFolder
                    ' holds only paths added in this dialog, and Cancel leaves targets that were
                    ' already in the ReportSelectionInfo.
                    If Not (objReportSelectionInfo.GetTargetFolder.Contains(e.Node.Tag.ToString())) Then
                        objReportSelectionInfo.GetTargetFolder.Add(e.Node.Tag.ToString())
                        listTargetFolder.Add(e.Node.Tag.ToString())
                    End If


                Else

                    If Not (e.Node.Checked) Then

                        ' Unchecking removes the path from both lists; List.Remove leaves a list
                        ' unchanged when the path is absent.
                        objReportSelectionInfo.GetTargetFolder.Remove(e.Node.Tag.ToString())
                        listTargetFolder.Remove(e.Node.Tag.ToString())

                    End If
                End If

            End If

        End If


        ' Runs in both modes: any check, including the replacement check in reference mode, makes
        ' this node the last used one and sets the export path. Unchecking leaves the previous
        ' values in place.
        If e.Node.Checked Then
            lastUsedTreeNode = Nothing
            lastUsedTreeNode = e.Node

            _isFolderSelected = True

            strExportFolderPath = e.Node.Tag.ToString()

        End If
    End Sub

    '#########################################################################################
    '*Procedure Name			       : FolderTreeView_AfterCollapse
    '*Arguments					       : sender - object, e - TreeViewEventArgs
    '*Return Arguments          : None
    '*Calling method				   : FolderTreeView
    '                             
    '*Calling Format					: EnumerateServers (ByVal treenode As TreeNode)
    '*Description               : It refers the treeview node while treeview control collapse event is called    
    '#########################################################################################
    Private Sub FolderTreeView_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles FolderTreeView.AfterCollapse
        ' Selecting the collapsed node raises AfterSelect when the selection changes, which
        ' reloads it through LoadMainFormDesktop; the wait cursor set in BeforeExpand is reset
        ' here.
        FolderTreeView.SelectedNode = e.Node
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    '#########################################################################################
    '*Procedure Name			       : FolderTreeView_AfterExpand
    '*Arguments					       : sender - object, e - TreeViewEventArgs
    '*Return Arguments          : None
    '*Calling method				   : FolderTreeView
    '                             
    '*Calling Format					: FolderTreeView_AfterExpand(sender as object, e as TreeView)
    '*Description               : It refers the treeview node while treeview control after expand event is called.
    '#########################################################################################
    Private Sub FolderTreeView_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles FolderTreeView.AfterExpand
        ' Making the expanded node the selected one is what fills its children: AfterSelect calls
        ' LoadMainFormDesktop, whose enumerator replaces the placeholder.
        FolderTreeView.SelectedNode = e.Node
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    '#########################################################################################
    '*Procedure Name			       : TreeView1_AfterSelect
    '*Arguments					       : sender - object, e - TreeViewEventArgs
    '*Return Arguments          : None
    '*Calling method				   : FolderTreeView
    '*Calling Format					: FolderTreeView_AfterExpand(sender as object, e as TreeView)
    '*Description               : It refers the treeview node while treeview control after select event occured .    
    '#########################################################################################
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles FolderTreeView.AfterSelect
        ' Every selection goes through the ImageKey dispatch; nodes that are already loaded only
        ' rebuild the content list.
        LoadMainFormDesktop(e.Node)
    End Sub

    '##################################################################################################
    '*Procedure Name         : Button_Click
    '*Arguments              : sender -> object, e -> EventArgs
    '*Return Arguments       : None
    '*Calling method         : None
    '*Calling Format         : Button_Click (sender As System.Object, e As System.EventArgs) 
    '*Description            : Invokes an Apply task when the user clicks the Apply button.
    '##################################################################################################
    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Try


            _isokBtnClicked = False

            ' DialogResult is set to Cancel before Close, so a ShowDialog caller sees Cancel.
            Me.DialogResult = DialogResult.Cancel

            ' Removes only the targets added since the dialog opened; after OK the session list is
            ' Nothing, which the null check covers.
            If Not objReportSelectionInfo Is Nothing AndAlso Not listTargetFolder Is Nothing Then
                For Each targetFolder As String In listTargetFolder
                    If objReportSelectionInfo.GetTargetFolder.Contains(targetFolder) Then
                        objReportSelectionInfo.GetTargetFolder.Remove(targetFolder)
                    End If
                Next
            End If


            ' Close raises FormClosing, which saves the last checked folder on Cancel as well.
            Me.Close()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------
    '	Procedure Name			: Button1_Click()
    '	Agruments				: Object, EventArgs
    '	Return Parameter		: None
    '	Description				: This method are used to validate the selected folders.
    '-----------------------------------------------------------------------------------------------------------------------
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
        ' The OK check has two parts: something must have been checked at some point, and a
        ' reference or target must be recorded now.
        If _isFolderSelected = True Then
            If _referenceFolderList.Count > 0 Or objReportSelectionInfo.GetTargetFolder.Count > 0 Then
                _isokBtnClicked = True

                If Not listTargetFolder Is Nothing Then
                    ' Clearing and dropping the session list commits the added targets, because
                    ' Cancel's undo loop can no longer reach them.
                    listTargetFolder.Clear()
                    listTargetFolder = Nothing
                End If

                ' Close raises FormClosing, which saves the last checked folder; no DialogResult
                ' is set here, so IsOkBtnClicked carries the outcome.
                Me.Close()
            Else

                MessageBox.Show("Select a folder.", _productLongName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If
        Else
            MessageBox.Show("Select a folder.", _productLongName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub

    '##################################################################################################################################
    '*Procedure Name         : GetSelectedFolderName
    '*Arguments              : None
    '*Return Arguments       : Boolean
    '*Calling method         : BrowseForFoldersDialog_FormClosing
    '*Calling Format         : GetSelectedFolderName()
    '*Description            : Saves the path of the last used folder in the application settings file
    '################################################################################################################################

    Private Function GetSelectedFolderName() As Boolean
        Dim isSuccess As Boolean
        Dim ds As DataSet = New DataSet
        Dim blnEntryValue As Boolean = False
        Try

            ' Nothing is saved until some node has been checked; the result is True whenever one
            ' has, even when the settings file is absent and nothing is written.
            If Not (lastUsedTreeNode Is Nothing) Then

                ds.Dispose()

                ' The settings file is only updated, never created here, so with no
                ' applicationsettings.xml beside the executable the last folder is not remembered.
                If System.IO.File.Exists(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")) = True Then

                    ds.ReadXml(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml"))

                    ' The table and its column are created when missing, so a settings file
                    ' without them still gains the entry.
                    If Not (ds.Tables.Contains("LastUsedFolder")) Then
                        ds.Tables.Add("LastUsedFolder")
                    End If

                    If Not (ds.Tables("LastUsedFolder").Columns.Contains("Folder")) Then
                        ds.Tables("LastUsedFolder").Columns.Add("Folder")
                    End If

                    ' Rows are cleared first so the table holds exactly one row, which Load reads
                    ' as Rows(0).
                    ds.Tables("LastUsedFolder").Rows.Clear()
                    ' FullPath joins node texts with the TreeView separator, for example
                    ' "Desktop\My Computer\Backup(D:)\Reports". That is a tree path rather than a
                    ' file-system path, and Load splits it back to walk the tree.
                    ds.Tables("LastUsedFolder").Rows.Add(lastUsedTreeNode.FullPath.ToString)

                    ' WriteXml rewrites the whole file with every table that was read, not only
                    ' LastUsedFolder.
                    ds.WriteXml(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml"))

                End If

                blnEntryValue = True


            End If

            isSuccess = blnEntryValue

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally
            ds.Dispose()
        End Try

        Return isSuccess
    End Function

    '######################################################################################
    '*Procedure Name					: BrowseForFoldersDialog_Activated
    '*Arguments							: None
    '*Return Arguments					: None
    '*Calling method					: OutlookWrapper
    '*Calling Format					:
    '*Description               		:
    '############################################################
    Private Sub BrowseForFoldersDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' Activated fires each time the form gains focus; the flag limits this block to the first
        ' time, after Load has built the root.
        If Not (isFormActivated) Then

            isFormActivated = True

            ' Refresh paints the form before the tree work that follows.
            Me.Refresh()

            Cursor.Current = Cursors.WaitCursor

            ' Expanding the root raises AfterExpand, which selects the root and builds the desktop
            ' children through LoadMainFormDesktop.
            DesktopItems.Expand()


            ' The path is expanded here only when the caller turned on tree enumeration or
            ' comparison mode; Load has already run SetReferenceFolderInTreeView when a saved
            ' folder was found.
            If DoTreeViewEnumeration = True Or BrowseForFolderInfo = True Then

                ' SetReferenceFolderInTreeView returns objReportSelectionInfo itself, so this
                ' assignment keeps the same object.
                objReportSelectionInfo = SetReferenceFolderInTreeView(strExpandNode)

            End If
            Cursor.Current = Cursors.Default

        End If
    End Sub

    '############################################################
    '*Procedure Name					: BrowseForFoldersDialog_FormClosing
    '*Arguments							: None
    '*Return Arguments					: None
    '*Calling method					: None
    '*Calling Format					:
    '*Description               		:
    '############################################################
    Private Sub BrowseForFoldersDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Runs for OK, Cancel and the window's close box alike; the Boolean result is ignored.
        GetSelectedFolderName()

    End Sub

    '############################################################
    '*Procedure Name					: BrowseForFoldersDialog_Load
    '*Arguments							: None
    '*Return Arguments					: None
    '*Calling method					: OutlookWrapper
    '                                   : 
    '*Calling Format					:
    '*Description               		:
    '############################################################
    Private Sub BrowseForFoldersDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ds As DataSet = New DataSet()
        Try

            ' No settings file, or no LastUsedFolder table, only builds the root; a table with a
            ' Folder column also expands the saved path.
            If System.IO.File.Exists(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml")) = True Then

                ds.ReadXml(System.IO.Path.Combine(My.Application.Info.DirectoryPath, "applicationsettings.xml"))

                If ds.Tables.Contains("LastUsedFolder") Then

                    If ds.Tables("LastUsedFolder").Columns.Contains("Folder") Then

                        ' Only the first cell of the first row is read, matching the single row
                        ' GetSelectedFolderName writes.
                        strExpandNode = ds.Tables("LastUsedFolder").Rows(0).Item(0).ToString()

                        ' A saved path starting with "\\" gets "Desktop\Entire Network" prepended
                        ' so its tokens start at the tree root: "\\SRV1\Reports" becomes
                        ' "Desktop\Entire Network\\SRV1\Reports", and the empty token from the
                        ' doubled backslash is skipped when it is split.
                        If strExpandNode.StartsWith("\\") Then
                            strExpandNode = "Desktop\Entire Network" & strExpandNode
                        Else
                            strExpandNode = String.Concat(strExpandNode)
                        End If

                        ' This replaces any path ExpandTreeView stored before ShowDialog. The root
                        ' has to be built first because SetReferenceFolderInTreeView walks
                        ' FolderTreeView.Nodes.
                        If Not (strExpandNode Is Nothing) Then
                            'Initialize the folder path in the treeview and expand that path
                            MainFormInitialize()

                            objReportSelectionInfo = SetReferenceFolderInTreeView(strExpandNode)
                        End If

                    End If
                Else
                    MainFormInitialize()
                End If

            Else
                MainFormInitialize()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        Finally

            ds.Dispose()
        End Try
    End Sub

    '################################################################################
    '*Procedure Name         : ExpandTreeView
    '*Arguments              : expandableNode - string 
    '                          objReportInfo - ReportOpearationInfo
    '*Return Arguments       : None
    '*Calling method         : 
    '*Methods List           : SetReferenceFolderInTreeView
    '*Calling Format         : ExpandTreeView(ByVal expandableNode As String, Optional ByVal objReportInfo As ReportOperationInfo = Nothing)
    '*Description            : Used to expand the Treeview path (when comparing folders)
    '###############################################################################
    Public Function ExpandTreeView(ByVal expandableNode As String, Optional ByVal objReportInfo As ARK_Data_Management.ReportSelectionInfo = Nothing) As ARK_Data_Management.ReportSelectionInfo
        Try
            ' A supplied ReportSelectionInfo replaces the dialog's own, so the check handlers edit
            ' the caller's object, which is also what is returned.
            If Not (objReportInfo Is Nothing) Then
                objReportSelectionInfo = objReportInfo
            End If

            ' strReferenceFile keeps the raw path so the comparison-mode handlers can refuse it as
            ' a target.
            strReferenceFile = expandableNode

            ' UNC paths are placed under Entire Network and other paths under My Computer:
            ' "C:\Data" becomes "My Computer\C:\Data", and "\\SRV1\Reports" becomes
            ' "Desktop\Entire Network\\\SRV1\Reports", whose empty split tokens are dropped later.
            If expandableNode.StartsWith("\\") Then
                expandableNode = "Desktop\" & "Entire Network" & "\" & expandableNode
            Else
                expandableNode = "My Computer\" & expandableNode
            End If

            ' Load replaces this with the saved folder when the settings file holds one; otherwise
            ' the Activated handler expands it when DoTreeViewEnumeration or BrowseForFolderInfo
            ' is set.
            strExpandNode = expandableNode

            ' ShowDialog blocks until the form closes, so the value returned below reflects the
            ' user's checks.
            Me.ShowDialog()

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)
        End Try

        Return objReportSelectionInfo
    End Function



    '################################################################################
    '*Procedure Name         : PrintRecursive
    '*Arguments              : currentNode --> Treenode
    '*Return Arguments       : None
    '*Calling method         : 
    '*Methods List           : ExpandTreeView
    '*Calling Format         : PrintRecursive(ByVal currentNode As TreeNode)
    '*Description            : Used to expand the Treeview path (when comparing folders)
    '###############################################################################
    Private Sub PrintRecursive(ByVal currentNode As TreeNode)

        ' Searches one level of children for pathTokens(count), with the class field count as a
        ' shared cursor: each match advances it, expands the child and recurses into it. count
        ' starts at 1 because token 0 names the root passed in. Example: tokens Desktop, My
        ' Computer, Backup(D:), Reports expand My Computer, then the drive node, then Reports.
        Try
            Dim strPrintValue As String = Nothing
            Dim childNode As TreeNode = Nothing
            Dim FoundFile As Boolean = False
            Dim allDrives() As DriveInfo = System.IO.DriveInfo.GetDrives()

            For Each objChildTreeNode As TreeNode In currentNode.Nodes

                strPrintValue = objChildTreeNode.Text.ToString

                ' A trailing backslash is trimmed so node text such as "C:\" compares as "C:"; the
                ' untrimmed text is also tried on the comparison below.
                If strPrintValue.EndsWith("\") Then
                    strPrintValue = Mid(strPrintValue, 1, strPrintValue.Length - 1)
                End If


                ' When count reaches pathTokens.Count, every token has been matched and the loop
                ' stops.
                If Not (count = pathTokens.Count) Then

                    ' Both sides are lowered, so matching ignores letter case.
                    If pathTokens(count).ToLower = strPrintValue.ToLower Or pathTokens(count).ToLower = objChildTreeNode.Text.ToLower Then
                        count += 1
                        ' Expand raises AfterExpand, which selects and loads this child, so its
                        ' real children exist before the recursive call searches them.
                        objChildTreeNode.Expand()
                        PrintRecursive(objChildTreeNode)
                    End If
                Else
                    Exit For
                End If
            Next

            ' count is set to 0 whenever any level finishes, inner levels included, so remaining
            ' siblings at an outer level are then compared with pathTokens(0), and a later walk
            ' starts from index 0 rather than 1.
            count = 0

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)

        End Try

    End Sub

    '################################################################################
    '*Procedure Name         : SetReferenceFolderInTreeView
    '*Arguments              : expandableNode - string  
    '*ReturnArguments       : True or False
    '*Calling method         : 
    '*Methods List           : 
    '                         : PrintRecursive
    '*Calling Format         : SetReferenceFolderInTreeView(ByVal expandableNode As String)
    '*Description            : Select the reference folders in the tree view
    '###############################################################################
    Private Function SetReferenceFolderInTreeView(ByVal expandableNode As String) As ARK_Data_Management.ReportSelectionInfo
        Dim objString As Object = Nothing
        Dim objF As New TreeNode
        Try
            Dim drive As String = Nothing
            Dim allDrives() As DriveInfo = System.IO.DriveInfo.GetDrives()

            ' Split on backslash keeps empty tokens for doubled separators; those are skipped
            ' below.
            strFolderPathTokens = Split(expandableNode, "\")

            If FolderTreeView.Nodes.Count > 0 Then
                objF.Text = FolderTreeView.Nodes(0).Tag
            End If

            For Each folderpath As String In strFolderPathTokens

                ' Empty tokens are dropped, and the rest are appended after whatever pathTokens
                ' already holds, because the list is not cleared here.
                If Not folderpath = "" And Not folderpath Is Nothing Then

                    For Each objDrives As DriveInfo In allDrives

                        ' drive becomes the drive name without its backslash, for example "C:". A
                        ' token equal to it is added once inside the loop and again after it, so
                        ' "My Computer\C:\Data" yields My Computer, C:, C:, Data.
                        If objDrives.Name.EndsWith("\") Then
                            drive = objDrives.Name
                            drive = Mid(drive, 1, drive.Length - 1)
                        End If

                        If folderpath = drive Then
                            pathTokens.Add(drive)
                            Exit For
                        End If
                    Next
                    pathTokens.Add(folderpath)
                End If


            Next

            ' Each root is expanded first, which builds its children through AfterExpand, and is
            ' then searched by PrintRecursive.
            For Each objRootTreeNode As TreeNode In FolderTreeView.Nodes

                objRootTreeNode.Expand()

                PrintRecursive(objRootTreeNode)

            Next

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog("ARKAT-" & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Number, ex.Message)

        End Try

        ' Returns the dialog's own objReportSelectionInfo, which this method does not change.
        Return objReportSelectionInfo
    End Function


    '###########################################################################################
    '*Procedure Name         : FolderTreeView_BeforeCheck
    '*Arguments              : sender -> object, e -> EventArgs
    '*Return Arguments       : None
    '*Calling method         : None
    '*Calling Format         : FolderTreeView_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles FolderTreeView.BeforeCheck
    '*Description            : Used to check the treeview particular node is already checked.
    '###########################################################################################
    Private Sub FolderTreeView_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles FolderTreeView.BeforeCheck

        ' Only a change from unchecked to checked is vetted; setting e.Cancel keeps the box clear,
        ' so AfterCheck does not run for it.
        If Not e.Node.Checked Then

            ' In comparison mode the node whose Tag equals the reference path cannot become a
            ' target.
            If strReferenceFile = e.Node.Tag.ToString() AndAlso BrowseForFolderInfo Then

                MessageBox.Show("The reference folder and the comparison folder cannot be same. Select any other valid folder for comparison.", _productLongName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                e.Cancel = True

            ElseIf objReportSelectionInfo.GetTargetFolder.Contains(e.Node.Tag.ToString()) Then

                ' A path already in GetTargetFolder is refused in either mode, including one the
                ' caller recorded before the dialog opened.
                MessageBox.Show("Selected folder is already added. Please choose any other valid folder.", _productLongName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True

            End If

        End If


    End Sub

    '################################################################################################################################
    '*Procedure Name             :FolderTreeView_BeforeExpand
    '*Arguments                  :<sender> object ,<e> TreeVeiwCancelEventArgs
    '*Return Arguments           : None
    '*Calling method             : None
    '*Calling Format             : FolderTreeView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles FolderTreeView.BeforeExpand
    '*Description                : Handles before pathtoken expand event by refreshing the chile node in the treeview
    '###################################################################################################################################
    Private Sub FolderTreeView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles FolderTreeView.BeforeExpand
        ' Repaints and shows a wait cursor while the expansion loads children; AfterExpand or
        ' AfterCollapse restores the default cursor.
        Me.Refresh()
        Cursor.Current = Cursors.WaitCursor
    End Sub

#Region "Track folder path when it is selected"
    Public Property ExportPath() As String
        Get
            ' Tag of the last checked node as set by AfterCheck; a value assigned here is replaced
            ' by the next check.
            Return strExportFolderPath
        End Get
        Set(ByVal value As String)
            strExportFolderPath = value
        End Set
    End Property

    Private Sub FolderTreeView_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles FolderTreeView.NodeMouseClick

    End Sub

    Private Sub ContentList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentList.Click
        ' Focus goes back to the tree on a click, double-click or focus of the list, so the list
        ' shows files but does not keep focus.
        FolderTreeView.Focus()
        ContentList.Refresh()
    End Sub

    Private Sub ContentList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentList.DoubleClick
        FolderTreeView.Focus()
        ContentList.Refresh()
    End Sub

    Private Sub ContentList_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentList.GotFocus
        FolderTreeView.Focus()
        ContentList.Refresh()
    End Sub
#End Region

    Private Sub ContentList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentList.SelectedIndexChanged

    End Sub
End Class
