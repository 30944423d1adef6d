Imports Pelvera.Office.Application.LogWriter
Imports Pelvera.Office.Application.Logging
Imports System.IO
Imports Microsoft.Web.Administration
Imports Microsoft.Win32
Imports Microsoft.Win32.Registry
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement
Imports Pelvera.Office.Application
Imports System.Reflection
Partial Public Class frmComparisonReports
    Inherits System.Windows.Forms.Form
    Implements IComparer

    ''' <summary>
    ''' Text is appended at the caret through SelectedText. Each SelectionFont or SelectionColor
    ''' assignment styles only the text inserted after it, so the order of these pairs decides the
    ''' formatting.
    ''' </summary>
    Private Sub Displaysummaryreports()

        ' Displaying the summary reports
        With rxtSummary
            ' A copy of the starting selection font, captured once, before any formatting changes.
            ' Every regular-style line then reuses its family and size, while headings use fixed 9
            ' and 10 point bold. (Mono hands out the box's own font, which Finally must not dispose.)
            Dim newfont As Font = CType(.SelectionFont.Clone(), Font)
            ' Redrawing (and, under Mono, laying out) the box is held back while the summary is
            ' written, and released by passing zero in Finally.
            mVariables.LockWindowUpdate(CLng(.Handle))
            Try
                .SelectionFont = New Font(newfont.FontFamily, 10, FontStyle.Bold)
                .SelectedText = "Summary" & vbCr & "***********" & vbCr
                ' This is Web site Comparison
                If rdoWebSites.Checked = True Then
                    .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                    ' The label ends without a line break, so the regular-font value written next
                    ' stays on the same line.
                    .SelectedText = "Compare option: " & Chr(0)
                    .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                    .SelectedText = "Baseline Web Site" & vbCr & vbCr

                    .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                    .SelectedText = "Baseline Web Site: " & Chr(0)

                    ' dicSelectedSite is shared by every list in this summary. It is cleared
                    ' before each gather so entries from the previous list are not printed again.
                    ' It must be created before this method runs; if it is Nothing, Clear throws
                    ' and the catch ends the summary early.
                    dicSelectedSite.Clear()
                    ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                    For Each BaselineNode As TreeNode In tvwBaseline.Nodes
                        Call RetrieveSelectedNodes(BaselineNode, dicSelectedSite)
                    Next
                    ' Retrieving the selected nodes from dictionary
                    For Each keyValue In dicSelectedSite
                        .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                        ' Every ticked baseline node is printed, each quoted on its own line, with
                        ' nothing restricting the baseline to one entry.
                        .SelectedText = "'" & keyValue.Key & "'" & vbCr & vbCr
                    Next

                    ' Displaying Compare site name(S)
                    .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                    .SelectedText = "Web Site(s) to compare: " & vbCr & vbCr

                    dicSelectedSite.Clear()
                    ' Recursively crate a treenode object from treeview
                    Dim rootCompareNode As TreeNode
                    For Each rootCompareNode In tvwCompare.Nodes
                        ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                        Call RetrieveSelectedNodes(rootCompareNode, dicSelectedSite)
                    Next

                    ' Retrieving the selected nodes from dictionary
                    Dim intI As Integer = 1
                    For Each keyValue In dicSelectedSite
                        .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                        .SelectionColor = Color.DarkRed
                        ' The 51 spaces indent each numbered item under its heading. The numbering
                        ' restarts at 1 for every list.
                        .SelectedText = Space(51) & intI & ". " & keyValue.Key & vbCr & vbCr
                        intI += 1
                    Next

                    ' displaying reports for comparing
                    .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                    .SelectedText = "Reports to compare: " & vbCr & vbCr

                    dicSelectedSite.Clear()
                    ' Recursively crate a treenode object from treeview
                    Dim rootReportSelectionNode As TreeNode
                    ' The loop below reads dicSelectedSite, so the reports listed are whatever
                    ' RetrieveSelectedReports leaves in that field after the Clear above.
                    For Each rootReportSelectionNode In tvwReportSelection.Nodes
                        ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                        Call RetrieveSelectedReports(rootReportSelectionNode)
                    Next

                    ' Retrieving the selected nodes from dictionary
                    intI = 1
                    ' If no reports are ticked, the heading is still written but no items follow.
                    For Each keyValue In dicSelectedSite
                        .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                        ' Report entries print the stored value, not the key, with backslashes
                        ' shown as dashes. For example, "Security\Authentication" prints as
                        ' "Security-Authentication".
                        .SelectedText = Space(51) & intI & ". " & keyValue.Value.Replace("\", "-") & vbCr & vbCr
                        intI += 1
                    Next

                    ' This is virtual comparison
                ElseIf rdoVirtualDirectory.Checked = True Then
                    .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                    .SelectedText = "Compare option: " & Chr(0)
                    .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                    .SelectedText = "Baseline Virtual Directory" & vbCr & vbCr

                    .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                    .SelectedText = "Baseline Virtual Directory: " & Chr(0)

                    dicSelectedSite.Clear()
                    ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                    For Each BaselineNode As TreeNode In tvwBaseline.Nodes
                        Call RetrieveSelectedNodes(BaselineNode, dicSelectedSite)
                    Next
                    ' Retrieving the selected nodes from dictionary
                    For Each keyValue In dicSelectedSite
                        .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                        .SelectedText = "'" & keyValue.Key & "'" & vbCr & vbCr
                    Next

                    .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                    .SelectedText = "Virtual Directorie(s) to compare: " & vbCr & vbCr

                    dicSelectedSite.Clear()
                    ' Recursively crate a treenode object from treeview
                    Dim rootCompareNode As TreeNode
                    For Each rootCompareNode In tvwCompare.Nodes
                        ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                        Call RetrieveSelectedNodes(rootCompareNode, dicSelectedSite)
                    Next

                    ' Retrieving the selected nodes from dictionary
                    Dim intI As Integer = 1
                    For Each keyValue In dicSelectedSite
                        .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                        .SelectionColor = Color.DarkRed
                        .SelectedText = Space(51) & intI & ". " & keyValue.Key & vbCr & vbCr
                        intI += 1
                    Next

                    ' displaying reports for comparing
                    .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                    .SelectedText = "Reports to compare: " & vbCr & vbCr

                    dicSelectedSite.Clear()
                    ' Recursively crate a treenode object from treeview
                    Dim rootReportSelectionNode As TreeNode
                    For Each rootReportSelectionNode In tvwReportSelection.Nodes
                        ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                        Call RetrieveSelectedReports(rootReportSelectionNode)
                    Next

                    ' Retrieving the selected nodes from dictionary
                    intI = 1
                    For Each keyValue In dicSelectedSite
                        .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                        .SelectedText = Space(51) & intI & ". " & keyValue.Value.Replace("\", "-") & vbCr & vbCr
                        intI += 1
                    Next

                    ' This is whole iis server comparison
                ElseIf rdoWholeServer.Checked = True Then

                    .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                    .SelectedText = "Compare option: " & Chr(0)

                    .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                    ' If neither check box is ticked, no option text follows the label and no
                    ' selection or report section is written below. Only the two server names
                    ' appear.
                    If chkWebSites.Checked = True And chkVitualDirectories.Checked = True Then
                        .SelectedText = "Server to Server (web sites and virtual directories)" & vbCr & vbCr
                    ElseIf chkWebSites.Checked = True Then
                        .SelectedText = "Server to Server (web sites)" & vbCr & vbCr
                    ElseIf chkVitualDirectories.Checked = True Then
                        .SelectedText = "Server to Server (virtual directories)" & vbCr & vbCr
                    End If


                    ' Display the baseline server
                    .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                    .SelectedText = "Baseline server: " & Chr(0)
                    .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                    ' The server names are trimmed and quoted, so leading or trailing spaces typed
                    ' in the text boxes do not show in the summary.
                    .SelectedText = "'" & Trim(txtBaseline.Text) & "'" & vbCr & vbCr

                    ' Display the comparing server
                    .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                    .SelectedText = "Compare server: " & Chr(0)
                    .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                    .SelectedText = "'" & Trim(txtCompare.Text) & "'" & vbCr & vbCr

                    If chkWebSites.Checked = True And chkVitualDirectories.Checked = True Then
                        .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                        .SelectedText = "Selected Web Site(s) and Virtual Directorie(s): " & vbCr
                        Dim intI As Integer = 1
                        dicSelectedSite.Clear()
                        ' Recursively crate a treenode object from treeview
                        Dim rootBaselineandcompareNode As TreeNode
                        ' The whole-server lists read tvwBaselineAndCompare rather than the
                        ' separate baseline and compare trees used by the other two options.
                        For Each rootBaselineandcompareNode In tvwBaselineAndCompare.Nodes
                            ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                            Call RetrieveSelectedNodes(rootBaselineandcompareNode, dicSelectedSite)
                        Next
                        ' Retrieving the selected nodes from dictionary
                        Dim arrS() As String
                        Dim strtext As String
                        For Each keyValue In dicSelectedSite
                            .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                            ' Keys here are FullPath values from tvwBaselineAndCompare, which
                            ' start with the root node text. Only keys containing a backslash are
                            ' shortened.
                            strtext = keyValue.Key
                            If strtext.Contains("\") Then
                                arrS = Split(strtext, "\")
                                If IsArray(arrS) Then
                                    ' Replace removes the first path segment plus its backslash,
                                    ' so the server name is not repeated under the baseline and
                                    ' compare server lines. For example, "SRV-A\Default Web
                                    ' Site\App" prints as "Default Web Site\App".
                                    strtext = Replace(strtext, arrS(0) & "\", "", 1, 1)
                                End If
                            End If

                            .SelectionColor = Color.DarkRed
                            .SelectedText = Space(51) & intI & ". " & strtext & vbCr & vbCr
                            intI += 1
                        Next

                        ' displaying reports for comparing
                        .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                        .SelectedText = "Selected reports for web site(s) to display : " & vbCr & vbCr

                        dicSelectedSite.Clear()
                        ' Recursively crate a treenode object from treeview
                        Dim rootReportSelectionNode As TreeNode
                        For Each rootReportSelectionNode In tvwReportSelection.Nodes
                            ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                            Call RetrieveSelectedReports(rootReportSelectionNode)
                        Next

                        ' Retrieving the selected nodes from dictionary
                        intI = 1
                        For Each keyValue In dicSelectedSite
                            .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                            .SelectedText = Space(51) & intI & ". " & keyValue.Value.Replace("\", "-") & vbCr & vbCr
                            intI += 1
                        Next

                        ' Displaing selected reports on virtul Directories
                        .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                        .SelectedText = "Selected reports for virtual directorie(s) to display : " & vbCr & vbCr

                        dicSelectedSite.Clear()
                        ' Recursively crate a treenode object from treeview
                        Dim rootVirtualReportNode As TreeNode
                        ' The virtual directory reports come from a separate tree. In this branch,
                        ' web site reports and virtual directory reports are listed under their
                        ' own headings.
                        For Each rootVirtualReportNode In tvwVirtualReports.Nodes
                            ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                            Call RetrieveSelectedReports(rootVirtualReportNode)
                        Next

                        ' Retrieving the selected nodes from dictionary
                        intI = 1
                        For Each keyValue In dicSelectedSite
                            .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                            .SelectedText = Space(51) & intI & ". " & keyValue.Value.Replace("\", "-") & vbCr & vbCr
                            intI += 1
                        Next

                    ElseIf chkWebSites.Checked = True Then
                        .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                        .SelectedText = "Selected Web site(s): " & vbCr
                        Dim intI As Integer = 1
                        dicSelectedSite.Clear()
                        ' Recursively crate a treenode object from treeview
                        Dim rootBaselineandcompareNode As TreeNode
                        For Each rootBaselineandcompareNode In tvwBaselineAndCompare.Nodes
                            ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                            Call RetrieveSelectedNodes(rootBaselineandcompareNode, dicSelectedSite)
                        Next

                        ' Retrieving the selected nodes from dictionary
                        Dim arrS() As String
                        Dim strtext As String
                        For Each keyValue In dicSelectedSite
                            .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                            strtext = (keyValue.Key)
                            If strtext.Contains("\") Then
                                arrS = Split(strtext, "\")
                                If IsArray(arrS) Then
                                    strtext = Replace(strtext, arrS(0) & "\", "", 1, 1)
                                End If
                            End If

                            .SelectionColor = Color.DarkRed
                            .SelectedText = Space(51) & intI & ". " & strtext & vbCr & vbCr
                            intI += 1
                        Next

                        ' displaying reports for comparing
                        .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                        .SelectedText = "Selected reports for web site(s) to display : " & vbCr & vbCr

                        dicSelectedSite.Clear()
                        ' Recursively crate a treenode object from treeview
                        Dim rootReportSelectionNode As TreeNode
                        For Each rootReportSelectionNode In tvwReportSelection.Nodes
                            ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                            Call RetrieveSelectedReports(rootReportSelectionNode)
                        Next

                        ' Retrieving the selected nodes from dictionary
                        intI = 1
                        For Each keyValue In dicSelectedSite
                            .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                            .SelectedText = Space(51) & intI & ". " & keyValue.Value.Replace("\", "-") & vbCr & vbCr
                            intI += 1
                        Next
                    ElseIf chkVitualDirectories.Checked = True Then

                        .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                        .SelectedText = "Selected Virtual Directorie(s): " & vbCr
                        Dim intI As Integer = 1
                        dicSelectedSite.Clear()
                        ' Recursively crate a treenode object from treeview
                        Dim rootBaselineandcompareNode As TreeNode
                        For Each rootBaselineandcompareNode In tvwBaselineAndCompare.Nodes
                            ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                            Call RetrieveSelectedNodes(rootBaselineandcompareNode, dicSelectedSite)
                        Next

                        ' Retrieving the selected nodes from dictionary
                        Dim arrS() As String
                        Dim strtext As String
                        For Each keyValue In dicSelectedSite
                            .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                            strtext = (keyValue.Key)
                            If strtext.Contains("\") Then
                                arrS = Split(strtext, "\")
                                If IsArray(arrS) Then
                                    strtext = Replace(strtext, arrS(0) & "\", "", 1, 1)
                                End If
                            End If

                            .SelectionColor = Color.DarkRed
                            .SelectedText = Space(51) & intI & ". " & strtext & vbCr & vbCr
                            intI += 1
                        Next

                        ' displaying reports for comparing
                        .SelectionFont = New Font(newfont.FontFamily, 9, FontStyle.Bold)
                        .SelectedText = "Selected reports for virtual directorie(s) to display : " & vbCr & vbCr

                        dicSelectedSite.Clear()
                        ' Recursively crate a treenode object from treeview
                        Dim rootReportSelectionNode As TreeNode
                        For Each rootReportSelectionNode In tvwReportSelection.Nodes
                            ' Recursively process each root node and add the tagged(web site name ) binded to the tree nodes  to dictionaries
                            Call RetrieveSelectedReports(rootReportSelectionNode)
                        Next

                        ' Retrieving the selected nodes from dictionary
                        intI = 1
                        For Each keyValue In dicSelectedSite
                            .SelectionFont = New Font(newfont.FontFamily, newfont.Size, FontStyle.Regular)
                            .SelectedText = Space(51) & intI & ". " & keyValue.Value.Replace("\", "-") & vbCr & vbCr
                            intI += 1
                        Next

                    End If

                End If
            Catch ex As Exception
                ' Errors are logged under the form and method name, and the method returns with
                ' whatever text was already written.
                Call ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
                ' Setting the font to Nothing here keeps the Finally block from disposing the same
                ' object a second time.
                If newfont IsNot Nothing Then
                    newfont.Dispose()
                    newfont = Nothing
                End If
            Finally
                mVariables.LockWindowUpdate(CLng(System.IntPtr.Zero))
                If newfont IsNot Nothing Then
                    newfont.Dispose()
                    newfont = Nothing
                End If
            End Try
        End With

    End Sub

    ' Recursively retrieve the keys and tagged names from the Treenodes 
    'pass the dictionary object by referance ( ByRef - For saving the retrieve keys and type)
    Private Sub RetrieveSelectedNodes(ByVal tvwNode As TreeNode, ByRef dicCommon As Dictionary(Of String, String))
        ' The catch sits inside each recursion level. A throw ends only the current loop; entries
        ' added before it stay in the dictionary, and the caller continues with its next sibling.
        Try
            Dim Subnode As TreeNode
            ' Only descendants are tested, never tvwNode itself, so a ticked root node is never
            ' added. Children are searched whatever their image key, so ticked nodes under an
            ' unticked parent are still collected.
            For Each Subnode In tvwNode.Nodes
                ' Only allow if item is in checked state
                If Subnode.ImageKey = "Check" Or Subnode.ImageKey = "Uncheck" Then
                    ' Only the "Check" image marks a node as selected. The key is FullPath, so two
                    ' ticked nodes with the same path make Add throw.
                    If Subnode.ImageKey = "Check" Then
                        ' Add (web site name) from the Tagged item binded with tree nodes
                        dicCommon.Add(Subnode.FullPath, Subnode.Tag)
                    End If
                End If
                ' Recursively retrieve the Sub nodes 
                Call RetrieveSelectedNodes(Subnode, dicCommon)
            Next
        Catch ex As Exception
            Call ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub
    ' Retrieve the keys and tagged names from the child Treenodes 
    'pass the dictionary object by referance ( ByRef - For saving the retrieve keys and type)
    Private Sub RetrieveSelectedNodesforWholeIISServer(ByVal tvwNode As TreeNode, ByRef dicCommon As Dictionary(Of String, String), ByVal dicBaselineorCommon As Dictionary(Of String, String), ByVal commonServerName As String)
        ' A throw from Add or from a node without a path separator is logged, and the remaining
        ' children are skipped.
        Try
            Dim Subnode As TreeNode
            Dim FullPath As String
            ' Only the direct children of tvwNode are examined here. Unlike RetrieveSelectedNodes,
            ' this does not recurse into grandchildren.
            For Each Subnode In tvwNode.Nodes
                ' Only allow if item is in checked state
                If Subnode.ImageKey = "Check" Or Subnode.ImageKey = "Uncheck" Then
                    If Subnode.ImageKey = "Check" Then
                        ' Add (web site name) from the Tagged item binded with tree nodes
                        For Each kvp As KeyValuePair(Of String, String) In dicBaselineorCommon

                            ' Nodes are matched by their text against the dictionary values,
                            ' ignoring case and surrounding spaces. Every matching entry is added,
                            ' not just the first.
                            If (Trim(kvp.Value).ToLower = Trim(Subnode.Text).ToLower) Then
                                FullPath = Subnode.FullPath
                                If (FullPath.Contains("\")) Then
                                    Dim arrFullpath() As String = Split(FullPath, "\")
                                    Dim fullpathresult As String = ""
                                    ' The part before the first backslash is exactly
                                    ' arrFullpath(0), so this swaps the leading server segment for
                                    ' commonServerName. For example, "SRV-A\Default Web Site" with
                                    ' commonServerName "SRV-B" becomes "SRV-B\Default Web Site".
                                    fullpathresult = Replace(FullPath.Substring(0, FullPath.IndexOf("\")), arrFullpath(0), commonServerName)
                                    fullpathresult &= FullPath.Substring(FullPath.IndexOf("\"))
                                    ' The key is the rewritten path and the value is the matching
                                    ' dictionary key. If two entries match the same node, or the
                                    ' path is already present, Add throws. The catch then ends the
                                    ' scan of the remaining children.
                                    dicCommon.Add(fullpathresult, kvp.Key)
                                End If
                            End If
                        Next

                    End If
                End If
            Next
        Catch ex As Exception
            Call ErrorLog.ActiveErrorLogWriter.WriteToLog("frmComparisonReports", System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub


End Class
