' Holds the designer-managed part of the main window: the disposal override, the toolbar, menu,
' panel and tree-view controls declared with events, and a few state fields for the form. Because
' the class is partial, these declarations merge with the rest of MainForm at compile time. The
' class commits to the IToolBarUpdate2 and ITreeViewToolBarUpdate contracts.
Imports System.Runtime.InteropServices
Imports Pelvera.ARKIIS.Common.AppSettings
Imports Pelvera.Common.Utilities
Imports Pelvera.ReportViewer.Billing
Imports Pelvera.Common
Imports Pelvera.ARKIIS.Common
Imports Pelvera.ARKIIS.UIManagement

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements Pelvera.ARKIIS.Common.IToolBarUpdate2
    Implements Pelvera.ARKIIS.Common.ITreeViewToolBarUpdate

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally guarantees MyBase.Dispose still runs if disposing the component container
        ' throws, so the form's window handle and base resources are released either way.
        Try
            ' When disposing is False the call comes from the finalizer, where other managed
            ' objects must not be touched. The container may also be Nothing if no components were
            ' ever added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in the rest of the class attach to these controls' events.
    ''' Friend exposes them to the whole assembly but not outside it.
    ''' </summary>
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PowerExport As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents WebSiteSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApplicationPoolReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BuiltinReportsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VirtualDirectoriesReports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnutaskManager As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents comparisonReports As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuApplicationsReports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlReportsbyGroup As System.Windows.Forms.Panel
    Friend WithEvents toolReportsbyGroup As System.Windows.Forms.ToolStrip
    Friend WithEvents lblReports As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbGroup As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tvrCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents tvrHide As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdOpen As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tvwReportsbyGroup As System.Windows.Forms.TreeView
    Friend WithEvents ShowActionPaneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ComparisonReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComparisonReportsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutomReportsmenuitem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomReportstoolStripMenuitem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomReports As System.Windows.Forms.ToolStripButton
    Friend WithEvents CustomReportsmnuItem As System.Windows.Forms.ToolStripMenuItem

#Region "variables declaration"

    ''' <summary>
    ''' Public fields, unlike properties, give no change notification or validation, so any caller
    ''' holding the form can overwrite these values directly.
    ''' </summary>
    Public _childFormCount As Integer

    Private _toolbarVisible As Boolean

    Public IsChildformSelected As Boolean

    Private contextMenu1 As ContextMenu

    Private _blnautoHide As Boolean

    ''' <summary>
    ''' Declared WithEvents outside the designer list, so handlers for this status strip and its
    ''' label can also use Handles clauses.
    ''' </summary>
    Friend WithEvents reportstatusStrip As StatusStrip
    Friend WithEvents toolStripReportButton As ToolStripLabel

    Private _panelWidth As Long

#End Region

End Class
