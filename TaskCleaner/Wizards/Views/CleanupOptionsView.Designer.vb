Namespace Wizards.Views

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Friend Class CleanupOptionsView
        Inherits Pelvera.Office.Application.UI.FormView

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblUnistallandCleanupDescription = New System.Windows.Forms.Label
            Me.lblUnistallDescription = New System.Windows.Forms.Label
            Me.UninstallARKIISOption = New System.Windows.Forms.RadioButton
            Me.CleanupWorkerFilesOption = New System.Windows.Forms.RadioButton
            Me.SuspendLayout()
            '
            'lblUnistallandCleanupDescription
            '
            Me.lblUnistallandCleanupDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.lblUnistallandCleanupDescription.Location = New System.Drawing.Point(60, 107)
            Me.lblUnistallandCleanupDescription.Name = "lblUnistallandCleanupDescription"
            Me.lblUnistallandCleanupDescription.Size = New System.Drawing.Size(510, 31)
            Me.lblUnistallandCleanupDescription.TabIndex = 1
            Me.lblUnistallandCleanupDescription.Text = "Remove all application files and uninstall ARKIIS application from the computer. " & _
            " Also cleanup all scheduled tasks, log files, exported files and other report se" & _
            "ttings."
            '
            'lblUnistallDescription
            '
            Me.lblUnistallDescription.AutoSize = True
            Me.lblUnistallDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.lblUnistallDescription.Location = New System.Drawing.Point(63, 55)
            Me.lblUnistallDescription.Name = "lblUnistallDescription"
            Me.lblUnistallDescription.Size = New System.Drawing.Size(385, 13)
            Me.lblUnistallDescription.TabIndex = 7
            Me.lblUnistallDescription.Text = "Remove all application files and uninstall ARKIIS application from the computer." & _
            ""
            '
            'UninstallARKIISOption
            '
            Me.UninstallARKIISOption.AutoSize = True
            Me.UninstallARKIISOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.UninstallARKIISOption.Location = New System.Drawing.Point(26, 35)
            Me.UninstallARKIISOption.Name = "UninstallARKIISOption"
            Me.UninstallARKIISOption.Size = New System.Drawing.Size(182, 17)
            Me.UninstallARKIISOption.TabIndex = 8
            Me.UninstallARKIISOption.TabStop = True
            Me.UninstallARKIISOption.Text = "Uninstall ARKIIS application"
            Me.UninstallARKIISOption.UseVisualStyleBackColor = True
            '
            'CleanupWorkerFilesOption
            '
            Me.CleanupWorkerFilesOption.AutoSize = True
            Me.CleanupWorkerFilesOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.CleanupWorkerFilesOption.Location = New System.Drawing.Point(26, 87)
            Me.CleanupWorkerFilesOption.Name = "CleanupWorkerFilesOption"
            Me.CleanupWorkerFilesOption.Size = New System.Drawing.Size(367, 17)
            Me.CleanupWorkerFilesOption.TabIndex = 9
            Me.CleanupWorkerFilesOption.TabStop = True
            Me.CleanupWorkerFilesOption.Text = "Uninstall ARKIIS application and cleanup application settings"
            Me.CleanupWorkerFilesOption.UseVisualStyleBackColor = True
            '
            'CleanupOptionsView
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.CleanupWorkerFilesOption)
            Me.Controls.Add(Me.UninstallARKIISOption)
            Me.Controls.Add(Me.lblUnistallDescription)
            Me.Controls.Add(Me.lblUnistallandCleanupDescription)
            Me.Description = "Cleaning up the information based on your selection"
            Me.Name = "CleanupOptionsView"
            Me.Size = New System.Drawing.Size(582, 247)
            Me.Title = "Cleanup Options"
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents lblUnistallandCleanupDescription As System.Windows.Forms.Label
        Friend WithEvents lblUnistallDescription As System.Windows.Forms.Label
        Friend WithEvents UninstallARKIISOption As System.Windows.Forms.RadioButton
        Friend WithEvents CleanupWorkerFilesOption As System.Windows.Forms.RadioButton

    End Class

End Namespace
