<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectiveBackupForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectiveBackupForm))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExploreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.BackupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackupToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripBackupWorkersSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.IncrementalByDayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitByDayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OverwriteOlderOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PickSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveSelectionsAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.RememberSelecToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.IgnoreArchiveFlagToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExploreToolStripMenuItem, Me.ToolStripMenuItem4, Me.BackupToolStripMenuItem, Me.BackupToToolStripMenuItem, Me.ToolStripBackupWorkersSeparator, Me.IncrementalByDayToolStripMenuItem, Me.SplitByDayToolStripMenuItem, Me.ToolStripMenuItem1, Me.OverwriteOlderOnlyToolStripMenuItem, Me.IgnoreArchiveFlagToolStripMenuItem, Me.ToolStripSeparator2, Me.PickSelectionToolStripMenuItem, Me.SaveSelectionsAsToolStripMenuItem, Me.ToolStripMenuItem2, Me.RememberSelecToolStripMenuItem, Me.ToolStripMenuItem3, Me.AboutToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.ShowCheckMargin = True
        Me.ContextMenuStrip1.ShowImageMargin = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(177, 304)
        '
        'ExploreToolStripMenuItem
        '
        Me.ExploreToolStripMenuItem.Name = "ExploreToolStripMenuItem"
        Me.ExploreToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.ExploreToolStripMenuItem.Text = "Explore"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(173, 6)
        '
        'BackupToolStripMenuItem
        '
        Me.BackupToolStripMenuItem.Name = "BackupToolStripMenuItem"
        Me.BackupToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.BackupToolStripMenuItem.Text = "Backup"
        '
        'BackupToToolStripMenuItem
        '
        Me.BackupToToolStripMenuItem.Name = "BackupToToolStripMenuItem"
        Me.BackupToToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.BackupToToolStripMenuItem.Text = "Backup To..."
        '
        'ToolStripBackupWorkersSeparator
        '
        Me.ToolStripBackupWorkersSeparator.Name = "ToolStripBackupWorkersSeparator"
        Me.ToolStripBackupWorkersSeparator.Size = New System.Drawing.Size(173, 6)
        '
        'IncrementalByDayToolStripMenuItem
        '
        Me.IncrementalByDayToolStripMenuItem.Name = "IncrementalByDayToolStripMenuItem"
        Me.IncrementalByDayToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.IncrementalByDayToolStripMenuItem.Text = "Group by Date"
        '
        'SplitByDayToolStripMenuItem
        '
        Me.SplitByDayToolStripMenuItem.Name = "SplitByDayToolStripMenuItem"
        Me.SplitByDayToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.SplitByDayToolStripMenuItem.Text = "Group by Day"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(173, 6)
        '
        'OverwriteOlderOnlyToolStripMenuItem
        '
        Me.OverwriteOlderOnlyToolStripMenuItem.Name = "OverwriteOlderOnlyToolStripMenuItem"
        Me.OverwriteOlderOnlyToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.OverwriteOlderOnlyToolStripMenuItem.Text = "Overwrite Older Only"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(173, 6)
        '
        'PickSelectionToolStripMenuItem
        '
        Me.PickSelectionToolStripMenuItem.Name = "PickSelectionToolStripMenuItem"
        Me.PickSelectionToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.PickSelectionToolStripMenuItem.Text = "Pick Selection"
        '
        'SaveSelectionsAsToolStripMenuItem
        '
        Me.SaveSelectionsAsToolStripMenuItem.Name = "SaveSelectionsAsToolStripMenuItem"
        Me.SaveSelectionsAsToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.SaveSelectionsAsToolStripMenuItem.Text = "Save Selection As..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(173, 6)
        '
        'RememberSelecToolStripMenuItem
        '
        Me.RememberSelecToolStripMenuItem.Name = "RememberSelecToolStripMenuItem"
        Me.RememberSelecToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.RememberSelecToolStripMenuItem.Text = "Save Settings"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(173, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'TreeView1
        '
        Me.TreeView1.CheckBoxes = True
        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(215, 185)
        Me.TreeView1.TabIndex = 1
        '
        'IgnoreArchiveFlagToolStripMenuItem
        '
        Me.IgnoreArchiveFlagToolStripMenuItem.Name = "IgnoreArchiveFlagToolStripMenuItem"
        Me.IgnoreArchiveFlagToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.IgnoreArchiveFlagToolStripMenuItem.Text = "Ignore Archive Flag"
        '
        'SelectiveBackupForm
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(215, 185)
        Me.Controls.Add(Me.TreeView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectiveBackupForm"
        Me.Opacity = 0.9R
        Me.Text = "VelleDex"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RememberSelecToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ToolStripBackupWorkersSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents IncrementalByDayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitByDayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OverwriteOlderOnlyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BackupToToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveSelectionsAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PickSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExploreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BackupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IgnoreArchiveFlagToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
