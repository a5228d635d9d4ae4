<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlSaveZoneData
    Inherits TasUserPeer.pnlBase

    'Form overrides dispose to clean up the component list.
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlSaveZoneData))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnDir = New System.Windows.Forms.Button()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.rbOnePerZone = New System.Windows.Forms.RadioButton()
        Me.rbDontSave = New System.Windows.Forms.RadioButton()
        Me.rbOneFile = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.tvSelectZones = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcZoneName = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeIcon1 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.ntZoneName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.zoneIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.RightClickMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.IncludeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExcludeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.RightClickMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnDir)
        Me.GroupBox1.Controls.Add(Me.txtPath)
        Me.GroupBox1.Controls.Add(Me.rbOnePerZone)
        Me.GroupBox1.Controls.Add(Me.rbDontSave)
        Me.GroupBox1.Controls.Add(Me.rbOneFile)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(508, 73)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Save Options"
        '
        'btnDir
        '
        Me.btnDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDir.Image = CType(resources.GetObject("btnDir.Image"), System.Drawing.Image)
        Me.btnDir.Location = New System.Drawing.Point(475, 41)
        Me.btnDir.Name = "btnDir"
        Me.btnDir.Size = New System.Drawing.Size(27, 23)
        Me.btnDir.TabIndex = 10
        Me.btnDir.UseVisualStyleBackColor = True
        '
        'txtPath
        '
        Me.txtPath.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPath.Location = New System.Drawing.Point(6, 41)
        Me.txtPath.Margin = New System.Windows.Forms.Padding(3, 3, 12, 3)
        Me.txtPath.Multiline = True
        Me.txtPath.Name = "txtPath"
        Me.txtPath.ReadOnly = True
        Me.txtPath.Size = New System.Drawing.Size(462, 26)
        Me.txtPath.TabIndex = 9
        '
        'rbOnePerZone
        '
        Me.rbOnePerZone.AutoSize = True
        Me.rbOnePerZone.Location = New System.Drawing.Point(157, 19)
        Me.rbOnePerZone.Name = "rbOnePerZone"
        Me.rbOnePerZone.Size = New System.Drawing.Size(105, 17)
        Me.rbOnePerZone.TabIndex = 0
        Me.rbOnePerZone.Text = "One file per zone"
        Me.rbOnePerZone.UseVisualStyleBackColor = True
        '
        'rbDontSave
        '
        Me.rbDontSave.AutoSize = True
        Me.rbDontSave.Location = New System.Drawing.Point(6, 19)
        Me.rbDontSave.Name = "rbDontSave"
        Me.rbDontSave.Size = New System.Drawing.Size(78, 17)
        Me.rbDontSave.TabIndex = 0
        Me.rbDontSave.Text = "Don't Save"
        Me.rbDontSave.UseVisualStyleBackColor = True
        '
        'rbOneFile
        '
        Me.rbOneFile.AutoSize = True
        Me.rbOneFile.Checked = True
        Me.rbOneFile.Location = New System.Drawing.Point(90, 19)
        Me.rbOneFile.Name = "rbOneFile"
        Me.rbOneFile.Size = New System.Drawing.Size(61, 17)
        Me.rbOneFile.TabIndex = 0
        Me.rbOneFile.TabStop = True
        Me.rbOneFile.Text = "One file"
        Me.rbOneFile.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.tvSelectZones)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 82)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(508, 273)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select zones to be saved..."
        '
        'tvSelectZones
        '
        Me.tvSelectZones.AllowDrop = True
        Me.tvSelectZones.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvSelectZones.BackColor = System.Drawing.SystemColors.Window
        Me.tvSelectZones.Columns.Add(Me.tcZoneName)
        Me.tvSelectZones.DefaultToolTipProvider = Nothing
        Me.tvSelectZones.DisplayDraggingNodes = True
        Me.tvSelectZones.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvSelectZones.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvSelectZones.Location = New System.Drawing.Point(6, 19)
        Me.tvSelectZones.Model = Nothing
        Me.tvSelectZones.Name = "tvSelectZones"
        Me.tvSelectZones.NodeControls.Add(Me.NodeIcon1)
        Me.tvSelectZones.NodeControls.Add(Me.ntZoneName)
        Me.tvSelectZones.SelectedNode = Nothing
        Me.tvSelectZones.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.MultiSameParent
        Me.tvSelectZones.Size = New System.Drawing.Size(496, 248)
        Me.tvSelectZones.TabIndex = 8
        Me.tvSelectZones.Text = "TreeViewAdv1"
        Me.tvSelectZones.UseColumns = True
        '
        'tcZoneName
        '
        Me.tcZoneName.Header = ""
        Me.tcZoneName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcZoneName.TooltipText = Nothing
        Me.tcZoneName.Width = 250
        '
        'NodeIcon1
        '
        Me.NodeIcon1.DataPropertyName = "myIcon"
        Me.NodeIcon1.LeftMargin = 1
        Me.NodeIcon1.ParentColumn = Me.tcZoneName
        '
        'ntZoneName
        '
        Me.ntZoneName.DataPropertyName = "zoneName"
        Me.ntZoneName.IncrementalSearchEnabled = True
        Me.ntZoneName.LeftMargin = 3
        Me.ntZoneName.ParentColumn = Me.tcZoneName
        '
        'zoneIcons
        '
        Me.zoneIcons.ImageStream = CType(resources.GetObject("zoneIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.zoneIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.zoneIcons.Images.SetKeyName(0, "bullet_green.png")
        Me.zoneIcons.Images.SetKeyName(1, "bullet_red.png")
        '
        'RightClickMenu
        '
        Me.RightClickMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IncludeToolStripMenuItem, Me.ExcludeToolStripMenuItem})
        Me.RightClickMenu.Name = "ContextMenuStrip1"
        Me.RightClickMenu.Size = New System.Drawing.Size(115, 48)
        '
        'IncludeToolStripMenuItem
        '
        Me.IncludeToolStripMenuItem.Image = My.Resources.tick
        Me.IncludeToolStripMenuItem.Name = "IncludeToolStripMenuItem"
        Me.IncludeToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.IncludeToolStripMenuItem.Text = "Include"
        '
        'ExcludeToolStripMenuItem
        '
        Me.ExcludeToolStripMenuItem.Image = My.Resources.cross
        Me.ExcludeToolStripMenuItem.Name = "ExcludeToolStripMenuItem"
        Me.ExcludeToolStripMenuItem.Size = New System.Drawing.Size(114, 22)
        Me.ExcludeToolStripMenuItem.Text = "Exclude"
        '
        'pnlSaveZoneData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "pnlSaveZoneData"
        Me.Size = New System.Drawing.Size(514, 358)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.RightClickMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbOnePerZone As System.Windows.Forms.RadioButton
    Friend WithEvents rbOneFile As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbDontSave As System.Windows.Forms.RadioButton
    Friend WithEvents tvSelectZones As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents btnDir As System.Windows.Forms.Button
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents tcZoneName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents NodeIcon1 As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents ntZoneName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents zoneIcons As System.Windows.Forms.ImageList
    Friend WithEvents RightClickMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents IncludeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcludeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
