<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlZoneSelection
    Inherits TasUserPeer.pnlBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlZoneSelection))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tbFromT3D = New System.Windows.Forms.ToolStripButton()
        Me.tbExportList = New System.Windows.Forms.ToolStripButton()
        Me.tbImportList = New System.Windows.Forms.ToolStripButton()
        Me.grpNoZonesInGroups = New System.Windows.Forms.GroupBox()
        Me.btnAutoAssign = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNumberGroups = New System.Windows.Forms.TextBox()
        Me.grpFilter = New System.Windows.Forms.GroupBox()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.TreeViewAdv1 = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcZoneName = New EDSL.Controls.Tree.TreeColumn()
        Me.tcUDIaMin = New EDSL.Controls.Tree.TreeColumn()
        Me.tcUDIaMax = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeIcon1 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.ntZoneName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ndUDIaMin = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ntUDIaMax = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnImportList = New System.Windows.Forms.Button()
        Me.btnExportList = New System.Windows.Forms.Button()
        Me.zoneIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.RightClickMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.IncludeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExcludeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.grpNoZonesInGroups.SuspendLayout()
        Me.grpFilter.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.RightClickMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ToolStrip1, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.grpNoZonesInGroups, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.grpFilter, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TreeViewAdv1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.ToolStripContainer1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 3)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 6)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(6)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 47.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1359, 968)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbFromT3D, Me.tbExportList, Me.tbImportList})
        Me.ToolStrip1.Location = New System.Drawing.Point(620, 125)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStrip1.Size = New System.Drawing.Size(224, 48)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Visible = False
        '
        'tbFromT3D
        '
        Me.tbFromT3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbFromT3D.Image = CType(resources.GetObject("tbFromT3D.Image"), System.Drawing.Image)
        Me.tbFromT3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbFromT3D.Name = "tbFromT3D"
        Me.tbFromT3D.Size = New System.Drawing.Size(36, 45)
        Me.tbFromT3D.Text = "From T3D"
        '
        'tbExportList
        '
        Me.tbExportList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbExportList.Image = CType(resources.GetObject("tbExportList.Image"), System.Drawing.Image)
        Me.tbExportList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbExportList.Name = "tbExportList"
        Me.tbExportList.Size = New System.Drawing.Size(36, 45)
        Me.tbExportList.Text = "Export List"
        '
        'tbImportList
        '
        Me.tbImportList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbImportList.Image = CType(resources.GetObject("tbImportList.Image"), System.Drawing.Image)
        Me.tbImportList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbImportList.Name = "tbImportList"
        Me.tbImportList.Size = New System.Drawing.Size(36, 45)
        Me.tbImportList.Text = "Import List"
        '
        'grpNoZonesInGroups
        '
        Me.grpNoZonesInGroups.Controls.Add(Me.btnAutoAssign)
        Me.grpNoZonesInGroups.Controls.Add(Me.Label1)
        Me.grpNoZonesInGroups.Controls.Add(Me.txtNumberGroups)
        Me.grpNoZonesInGroups.Location = New System.Drawing.Point(6, 6)
        Me.grpNoZonesInGroups.Margin = New System.Windows.Forms.Padding(6)
        Me.grpNoZonesInGroups.Name = "grpNoZonesInGroups"
        Me.grpNoZonesInGroups.Padding = New System.Windows.Forms.Padding(6)
        Me.grpNoZonesInGroups.Size = New System.Drawing.Size(608, 113)
        Me.grpNoZonesInGroups.TabIndex = 5
        Me.grpNoZonesInGroups.TabStop = False
        Me.grpNoZonesInGroups.Text = "Zones per group"
        Me.grpNoZonesInGroups.Visible = False
        '
        'btnAutoAssign
        '
        Me.btnAutoAssign.Location = New System.Drawing.Point(406, 40)
        Me.btnAutoAssign.Margin = New System.Windows.Forms.Padding(6)
        Me.btnAutoAssign.Name = "btnAutoAssign"
        Me.btnAutoAssign.Size = New System.Drawing.Size(174, 44)
        Me.btnAutoAssign.TabIndex = 7
        Me.btnAutoAssign.Text = "Auto Assign"
        Me.btnAutoAssign.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 50)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(275, 25)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Number of Zones per group"
        '
        'txtNumberGroups
        '
        Me.txtNumberGroups.Location = New System.Drawing.Point(298, 44)
        Me.txtNumberGroups.Margin = New System.Windows.Forms.Padding(6)
        Me.txtNumberGroups.Name = "txtNumberGroups"
        Me.txtNumberGroups.Size = New System.Drawing.Size(92, 31)
        Me.txtNumberGroups.TabIndex = 5
        '
        'grpFilter
        '
        Me.grpFilter.Controls.Add(Me.txtFilter)
        Me.grpFilter.Location = New System.Drawing.Point(685, 6)
        Me.grpFilter.Margin = New System.Windows.Forms.Padding(6)
        Me.grpFilter.Name = "grpFilter"
        Me.grpFilter.Padding = New System.Windows.Forms.Padding(6)
        Me.grpFilter.Size = New System.Drawing.Size(668, 113)
        Me.grpFilter.TabIndex = 6
        Me.grpFilter.TabStop = False
        Me.grpFilter.Text = "Zone Filter"
        '
        'txtFilter
        '
        Me.txtFilter.Location = New System.Drawing.Point(12, 44)
        Me.txtFilter.Margin = New System.Windows.Forms.Padding(6)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(622, 31)
        Me.txtFilter.TabIndex = 2
        '
        'TreeViewAdv1
        '
        Me.TreeViewAdv1.AllowDrop = True
        Me.TreeViewAdv1.BackColor = System.Drawing.SystemColors.Window
        Me.TreeViewAdv1.Columns.Add(Me.tcZoneName)
        Me.TreeViewAdv1.Columns.Add(Me.tcUDIaMin)
        Me.TreeViewAdv1.Columns.Add(Me.tcUDIaMax)
        Me.TableLayoutPanel1.SetColumnSpan(Me.TreeViewAdv1, 2)
        Me.TreeViewAdv1.DefaultToolTipProvider = Nothing
        Me.TreeViewAdv1.DisplayDraggingNodes = True
        Me.TreeViewAdv1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewAdv1.DragDropMarkColor = System.Drawing.Color.Black
        Me.TreeViewAdv1.LineColor = System.Drawing.SystemColors.ControlDark
        Me.TreeViewAdv1.Location = New System.Drawing.Point(6, 131)
        Me.TreeViewAdv1.Margin = New System.Windows.Forms.Padding(6)
        Me.TreeViewAdv1.Model = Nothing
        Me.TreeViewAdv1.Name = "TreeViewAdv1"
        Me.TreeViewAdv1.NodeControls.Add(Me.NodeIcon1)
        Me.TreeViewAdv1.NodeControls.Add(Me.ntZoneName)
        Me.TreeViewAdv1.NodeControls.Add(Me.ndUDIaMin)
        Me.TreeViewAdv1.NodeControls.Add(Me.ntUDIaMax)
        Me.TreeViewAdv1.SelectedNode = Nothing
        Me.TreeViewAdv1.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.MultiSameParent
        Me.TreeViewAdv1.Size = New System.Drawing.Size(1347, 784)
        Me.TreeViewAdv1.TabIndex = 7
        Me.TreeViewAdv1.Text = "TreeViewAdv1"
        Me.TreeViewAdv1.UseColumns = True
        '
        'tcZoneName
        '
        Me.tcZoneName.Header = "Zone Name"
        Me.tcZoneName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcZoneName.TooltipText = Nothing
        Me.tcZoneName.Width = 250
        '
        'tcUDIaMin
        '
        Me.tcUDIaMin.Header = "UDIa Min (lux)"
        Me.tcUDIaMin.IsVisible = False
        Me.tcUDIaMin.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcUDIaMin.TooltipText = Nothing
        Me.tcUDIaMin.Width = 80
        '
        'tcUDIaMax
        '
        Me.tcUDIaMax.Header = "UDIa Max (lux)"
        Me.tcUDIaMax.IsVisible = False
        Me.tcUDIaMax.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcUDIaMax.TooltipText = Nothing
        Me.tcUDIaMax.Width = 90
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
        Me.ntZoneName.EditEnabled = False
        Me.ntZoneName.IncrementalSearchEnabled = True
        Me.ntZoneName.LeftMargin = 3
        Me.ntZoneName.ParentColumn = Me.tcZoneName
        '
        'ndUDIaMin
        '
        Me.ndUDIaMin.DataPropertyName = "minUDIa"
        Me.ndUDIaMin.EditEnabled = False
        Me.ndUDIaMin.IncrementalSearchEnabled = True
        Me.ndUDIaMin.LeftMargin = 3
        Me.ndUDIaMin.ParentColumn = Me.tcUDIaMin
        '
        'ntUDIaMax
        '
        Me.ntUDIaMax.DataPropertyName = "maxUDIa"
        Me.ntUDIaMax.EditEnabled = False
        Me.ntUDIaMax.IncrementalSearchEnabled = True
        Me.ntUDIaMax.LeftMargin = 3
        Me.ntUDIaMax.ParentColumn = Me.tcUDIaMax
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Margin = New System.Windows.Forms.Padding(6)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(608, 0)
        Me.ToolStripContainer1.Location = New System.Drawing.Point(6, 131)
        Me.ToolStripContainer1.Margin = New System.Windows.Forms.Padding(6)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(608, 1)
        Me.ToolStripContainer1.TabIndex = 8
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 93.73333!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 6.266667!))
        Me.TableLayoutPanel2.Controls.Add(Me.btnImportList, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnExportList, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(679, 921)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(680, 47)
        Me.TableLayoutPanel2.TabIndex = 9
        '
        'btnImportList
        '
        Me.btnImportList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImportList.Image = My.Resources.Resources.folder_table
        Me.btnImportList.Location = New System.Drawing.Point(637, 0)
        Me.btnImportList.Margin = New System.Windows.Forms.Padding(0)
        Me.btnImportList.Name = "btnImportList"
        Me.btnImportList.Size = New System.Drawing.Size(41, 41)
        Me.btnImportList.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.btnImportList, "Load zone selection list from text file")
        Me.btnImportList.UseVisualStyleBackColor = True
        '
        'btnExportList
        '
        Me.btnExportList.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExportList.Image = My.Resources.Resources.table_save
        Me.btnExportList.Location = New System.Drawing.Point(596, 0)
        Me.btnExportList.Margin = New System.Windows.Forms.Padding(0)
        Me.btnExportList.Name = "btnExportList"
        Me.btnExportList.Size = New System.Drawing.Size(41, 41)
        Me.btnExportList.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.btnExportList, "Save zone selection list to text file")
        Me.btnExportList.UseVisualStyleBackColor = True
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
        Me.RightClickMenu.Size = New System.Drawing.Size(188, 80)
        '
        'IncludeToolStripMenuItem
        '
        Me.IncludeToolStripMenuItem.Image = My.Resources.Resources.tick
        Me.IncludeToolStripMenuItem.Name = "IncludeToolStripMenuItem"
        Me.IncludeToolStripMenuItem.Size = New System.Drawing.Size(187, 38)
        Me.IncludeToolStripMenuItem.Text = "Include"
        '
        'ExcludeToolStripMenuItem
        '
        Me.ExcludeToolStripMenuItem.Image = My.Resources.Resources.cross
        Me.ExcludeToolStripMenuItem.Name = "ExcludeToolStripMenuItem"
        Me.ExcludeToolStripMenuItem.Size = New System.Drawing.Size(187, 38)
        Me.ExcludeToolStripMenuItem.Text = "Exclude"
        '
        'pnlZoneSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(12.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.Name = "pnlZoneSelection"
        Me.Size = New System.Drawing.Size(1371, 979)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.grpNoZonesInGroups.ResumeLayout(False)
        Me.grpNoZonesInGroups.PerformLayout()
        Me.grpFilter.ResumeLayout(False)
        Me.grpFilter.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.RightClickMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tcZoneName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcUDIaMin As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcUDIaMax As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents ntZoneName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeIcon1 As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents zoneIcons As System.Windows.Forms.ImageList
    Friend WithEvents RightClickMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents IncludeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExcludeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ndUDIaMin As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents ntUDIaMax As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents grpNoZonesInGroups As System.Windows.Forms.GroupBox
    Friend WithEvents btnAutoAssign As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNumberGroups As System.Windows.Forms.TextBox
    Friend WithEvents grpFilter As System.Windows.Forms.GroupBox
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents TreeViewAdv1 As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tbFromT3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tbExportList As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbImportList As System.Windows.Forms.ToolStripButton
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnImportList As System.Windows.Forms.Button
    Friend WithEvents btnExportList As System.Windows.Forms.Button

End Class
