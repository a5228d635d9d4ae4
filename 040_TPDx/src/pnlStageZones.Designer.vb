Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlStageZones
    Inherits pnlBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlStageZones))
        Me.tvwZones = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcZones = New EDSL.Controls.Tree.TreeColumn()
        Me.nodZonIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodZonText = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.tlpStage1 = New System.Windows.Forms.TableLayoutPanel()
        Me.grpZones = New System.Windows.Forms.GroupBox()
        Me.tlpZones = New System.Windows.Forms.TableLayoutPanel()
        Me.tsZones = New System.Windows.Forms.ToolStrip()
        Me.btnExpandZones = New System.Windows.Forms.ToolStripButton()
        Me.btnCollapseZones = New System.Windows.Forms.ToolStripButton()
        Me.stSepZones2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRefreshZones = New System.Windows.Forms.ToolStripButton()
        Me.grpSystems = New System.Windows.Forms.GroupBox()
        Me.tlpSystems = New System.Windows.Forms.TableLayoutPanel()
        Me.tsSystems = New System.Windows.Forms.ToolStrip()
        Me.btnNewSys = New System.Windows.Forms.ToolStripButton()
        Me.btnRemSys = New System.Windows.Forms.ToolStripButton()
        Me.stSepSys = New System.Windows.Forms.ToolStripSeparator()
        Me.btnSysExpand = New System.Windows.Forms.ToolStripButton()
        Me.btnSysCollapse = New System.Windows.Forms.ToolStripButton()
        Me.stSepSys2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnSysRefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tscAddBy = New System.Windows.Forms.ToolStripComboBox()
        Me.tvwSystems = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcSystemName = New EDSL.Controls.Tree.TreeColumn()
        Me.tcSystemZoneCount = New EDSL.Controls.Tree.TreeColumn()
        Me.tcSystemType = New EDSL.Controls.Tree.TreeColumn()
        Me.mnuSystems = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.btnRemoveSystem = New System.Windows.Forms.ToolStripMenuItem()
        Me.nodSysIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodSysName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodSysZoneCount = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodSystemType = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.imgs = New System.Windows.Forms.ImageList(Me.components)
        Me.tlpStage1.SuspendLayout()
        Me.grpZones.SuspendLayout()
        Me.tlpZones.SuspendLayout()
        Me.tsZones.SuspendLayout()
        Me.grpSystems.SuspendLayout()
        Me.tlpSystems.SuspendLayout()
        Me.tsSystems.SuspendLayout()
        Me.mnuSystems.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvwZones
        '
        Me.tvwZones.AllowDrop = True
        Me.tvwZones.BackColor = System.Drawing.SystemColors.Window
        Me.tvwZones.Columns.Add(Me.tcZones)
        Me.tvwZones.DefaultToolTipProvider = Nothing
        Me.tvwZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwZones.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwZones.FullRowSelect = True
        Me.tvwZones.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwZones.Location = New System.Drawing.Point(3, 28)
        Me.tvwZones.Model = Nothing
        Me.tvwZones.Name = "tvwZones"
        Me.tvwZones.NodeControls.Add(Me.nodZonIcon)
        Me.tvwZones.NodeControls.Add(Me.nodZonText)
        Me.tvwZones.SelectedNode = Nothing
        Me.tvwZones.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwZones.Size = New System.Drawing.Size(294, 373)
        Me.tvwZones.TabIndex = 0
        Me.tvwZones.Text = "Unassigned Zones"
        Me.tvwZones.UseColumns = True
        '
        'tcZones
        '
        Me.tcZones.Header = "Zones"
        Me.tcZones.Sortable = True
        Me.tcZones.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcZones.TooltipText = Nothing
        Me.tcZones.Width = 250
        '
        'nodZonIcon
        '
        Me.nodZonIcon.DataPropertyName = "Image"
        Me.nodZonIcon.LeftMargin = 1
        Me.nodZonIcon.ParentColumn = Me.tcZones
        '
        'nodZonText
        '
        Me.nodZonText.DataPropertyName = "Name"
        Me.nodZonText.EditEnabled = False
        Me.nodZonText.IncrementalSearchEnabled = True
        Me.nodZonText.LeftMargin = 3
        Me.nodZonText.ParentColumn = Me.tcZones
        Me.nodZonText.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'tlpStage1
        '
        Me.tlpStage1.ColumnCount = 2
        Me.tlpStage1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStage1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStage1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpStage1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpStage1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpStage1.Controls.Add(Me.grpZones, 0, 0)
        Me.tlpStage1.Controls.Add(Me.grpSystems, 1, 0)
        Me.tlpStage1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpStage1.Location = New System.Drawing.Point(0, 0)
        Me.tlpStage1.Name = "tlpStage1"
        Me.tlpStage1.RowCount = 1
        Me.tlpStage1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpStage1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpStage1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpStage1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpStage1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpStage1.Size = New System.Drawing.Size(693, 463)
        Me.tlpStage1.TabIndex = 1
        '
        'grpZones
        '
        Me.grpZones.Controls.Add(Me.tlpZones)
        Me.grpZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpZones.Location = New System.Drawing.Point(20, 20)
        Me.grpZones.Margin = New System.Windows.Forms.Padding(20)
        Me.grpZones.Name = "grpZones"
        Me.grpZones.Size = New System.Drawing.Size(306, 423)
        Me.grpZones.TabIndex = 1
        Me.grpZones.TabStop = False
        Me.grpZones.Text = "Unassigned Zones"
        '
        'tlpZones
        '
        Me.tlpZones.ColumnCount = 1
        Me.tlpZones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpZones.Controls.Add(Me.tvwZones, 0, 1)
        Me.tlpZones.Controls.Add(Me.tsZones, 0, 0)
        Me.tlpZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpZones.Location = New System.Drawing.Point(3, 16)
        Me.tlpZones.Name = "tlpZones"
        Me.tlpZones.RowCount = 2
        Me.tlpZones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpZones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpZones.Size = New System.Drawing.Size(300, 404)
        Me.tlpZones.TabIndex = 0
        '
        'tsZones
        '
        Me.tsZones.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsZones.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnExpandZones, Me.btnCollapseZones, Me.stSepZones2, Me.btnRefreshZones})
        Me.tsZones.Location = New System.Drawing.Point(0, 0)
        Me.tsZones.Name = "tsZones"
        Me.tsZones.Size = New System.Drawing.Size(300, 25)
        Me.tsZones.TabIndex = 1
        Me.tsZones.Text = "ToolStrip1"
        '
        'btnExpandZones
        '
        Me.btnExpandZones.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnExpandZones.Image = CType(resources.GetObject("btnExpandZones.Image"), System.Drawing.Image)
        Me.btnExpandZones.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnExpandZones.Name = "btnExpandZones"
        Me.btnExpandZones.Size = New System.Drawing.Size(23, 22)
        Me.btnExpandZones.Text = "Expand"
        '
        'btnCollapseZones
        '
        Me.btnCollapseZones.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCollapseZones.Image = CType(resources.GetObject("btnCollapseZones.Image"), System.Drawing.Image)
        Me.btnCollapseZones.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCollapseZones.Name = "btnCollapseZones"
        Me.btnCollapseZones.Size = New System.Drawing.Size(23, 22)
        Me.btnCollapseZones.Text = "Collapse"
        '
        'stSepZones2
        '
        Me.stSepZones2.Name = "stSepZones2"
        Me.stSepZones2.Size = New System.Drawing.Size(6, 25)
        '
        'btnRefreshZones
        '
        Me.btnRefreshZones.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRefreshZones.Image = CType(resources.GetObject("btnRefreshZones.Image"), System.Drawing.Image)
        Me.btnRefreshZones.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRefreshZones.Name = "btnRefreshZones"
        Me.btnRefreshZones.Size = New System.Drawing.Size(23, 22)
        Me.btnRefreshZones.Text = "Refresh"
        '
        'grpSystems
        '
        Me.grpSystems.Controls.Add(Me.tlpSystems)
        Me.grpSystems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpSystems.Location = New System.Drawing.Point(366, 20)
        Me.grpSystems.Margin = New System.Windows.Forms.Padding(20)
        Me.grpSystems.Name = "grpSystems"
        Me.grpSystems.Size = New System.Drawing.Size(307, 423)
        Me.grpSystems.TabIndex = 2
        Me.grpSystems.TabStop = False
        Me.grpSystems.Text = "Systems"
        '
        'tlpSystems
        '
        Me.tlpSystems.ColumnCount = 1
        Me.tlpSystems.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpSystems.Controls.Add(Me.tsSystems, 0, 0)
        Me.tlpSystems.Controls.Add(Me.tvwSystems, 0, 1)
        Me.tlpSystems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpSystems.Location = New System.Drawing.Point(3, 16)
        Me.tlpSystems.Name = "tlpSystems"
        Me.tlpSystems.RowCount = 2
        Me.tlpSystems.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpSystems.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpSystems.Size = New System.Drawing.Size(301, 404)
        Me.tlpSystems.TabIndex = 0
        '
        'tsSystems
        '
        Me.tsSystems.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsSystems.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNewSys, Me.btnRemSys, Me.stSepSys, Me.btnSysExpand, Me.btnSysCollapse, Me.stSepSys2, Me.btnSysRefresh, Me.ToolStripSeparator1, Me.tscAddBy})
        Me.tsSystems.Location = New System.Drawing.Point(0, 0)
        Me.tsSystems.Name = "tsSystems"
        Me.tsSystems.Size = New System.Drawing.Size(301, 25)
        Me.tsSystems.TabIndex = 0
        Me.tsSystems.Text = "ToolStrip2"
        '
        'btnNewSys
        '
        Me.btnNewSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnNewSys.Image = CType(resources.GetObject("btnNewSys.Image"), System.Drawing.Image)
        Me.btnNewSys.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNewSys.Name = "btnNewSys"
        Me.btnNewSys.Size = New System.Drawing.Size(23, 22)
        Me.btnNewSys.ToolTipText = "Add a System"
        '
        'btnRemSys
        '
        Me.btnRemSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRemSys.Image = CType(resources.GetObject("btnRemSys.Image"), System.Drawing.Image)
        Me.btnRemSys.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemSys.Name = "btnRemSys"
        Me.btnRemSys.Size = New System.Drawing.Size(23, 22)
        Me.btnRemSys.Text = "ToolStripButton2"
        Me.btnRemSys.ToolTipText = "Remove Systems"
        '
        'stSepSys
        '
        Me.stSepSys.Name = "stSepSys"
        Me.stSepSys.Size = New System.Drawing.Size(6, 25)
        '
        'btnSysExpand
        '
        Me.btnSysExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSysExpand.Image = CType(resources.GetObject("btnSysExpand.Image"), System.Drawing.Image)
        Me.btnSysExpand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSysExpand.Name = "btnSysExpand"
        Me.btnSysExpand.Size = New System.Drawing.Size(23, 22)
        Me.btnSysExpand.Text = "ToolStripButton3"
        Me.btnSysExpand.ToolTipText = "Expand"
        '
        'btnSysCollapse
        '
        Me.btnSysCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSysCollapse.Image = CType(resources.GetObject("btnSysCollapse.Image"), System.Drawing.Image)
        Me.btnSysCollapse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSysCollapse.Name = "btnSysCollapse"
        Me.btnSysCollapse.Size = New System.Drawing.Size(23, 22)
        Me.btnSysCollapse.Text = "ToolStripButton4"
        Me.btnSysCollapse.ToolTipText = "Collapse"
        '
        'stSepSys2
        '
        Me.stSepSys2.Name = "stSepSys2"
        Me.stSepSys2.Size = New System.Drawing.Size(6, 25)
        '
        'btnSysRefresh
        '
        Me.btnSysRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSysRefresh.Image = CType(resources.GetObject("btnSysRefresh.Image"), System.Drawing.Image)
        Me.btnSysRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSysRefresh.Name = "btnSysRefresh"
        Me.btnSysRefresh.Size = New System.Drawing.Size(23, 22)
        Me.btnSysRefresh.Text = "ToolStripButton5"
        Me.btnSysRefresh.ToolTipText = "Refresh"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tscAddBy
        '
        Me.tscAddBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscAddBy.Name = "tscAddBy"
        Me.tscAddBy.Size = New System.Drawing.Size(121, 25)
        '
        'tvwSystems
        '
        Me.tvwSystems.AllowDrop = True
        Me.tvwSystems.AsyncExpanding = True
        Me.tvwSystems.BackColor = System.Drawing.SystemColors.Window
        Me.tvwSystems.Columns.Add(Me.tcSystemName)
        Me.tvwSystems.Columns.Add(Me.tcSystemZoneCount)
        Me.tvwSystems.Columns.Add(Me.tcSystemType)
        Me.tvwSystems.ContextMenuStrip = Me.mnuSystems
        Me.tvwSystems.DefaultToolTipProvider = Nothing
        Me.tvwSystems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwSystems.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwSystems.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwSystems.Location = New System.Drawing.Point(3, 28)
        Me.tvwSystems.Model = Nothing
        Me.tvwSystems.Name = "tvwSystems"
        Me.tvwSystems.NodeControls.Add(Me.nodSysIcon)
        Me.tvwSystems.NodeControls.Add(Me.nodSysName)
        Me.tvwSystems.NodeControls.Add(Me.nodSysZoneCount)
        Me.tvwSystems.NodeControls.Add(Me.nodSystemType)
        Me.tvwSystems.SelectedNode = Nothing
        Me.tvwSystems.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.MultiSameParent
        Me.tvwSystems.Size = New System.Drawing.Size(295, 373)
        Me.tvwSystems.TabIndex = 1
        Me.tvwSystems.Text = "Systems"
        Me.tvwSystems.UseColumns = True
        '
        'tcSystemName
        '
        Me.tcSystemName.Header = "System Name"
        Me.tcSystemName.Sortable = True
        Me.tcSystemName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcSystemName.TooltipText = Nothing
        Me.tcSystemName.Width = 150
        '
        'tcSystemZoneCount
        '
        Me.tcSystemZoneCount.Header = "Zones"
        Me.tcSystemZoneCount.Sortable = True
        Me.tcSystemZoneCount.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcSystemZoneCount.TooltipText = Nothing
        '
        'tcSystemType
        '
        Me.tcSystemType.Header = "Type"
        Me.tcSystemType.Sortable = True
        Me.tcSystemType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcSystemType.TooltipText = Nothing
        Me.tcSystemType.Width = 75
        '
        'mnuSystems
        '
        Me.mnuSystems.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnRemoveSystem})
        Me.mnuSystems.Name = "mnuSystems"
        Me.mnuSystems.Size = New System.Drawing.Size(114, 26)
        '
        'btnRemoveSystem
        '
        Me.btnRemoveSystem.Image = CType(resources.GetObject("btnRemoveSystem.Image"), System.Drawing.Image)
        Me.btnRemoveSystem.Name = "btnRemoveSystem"
        Me.btnRemoveSystem.Size = New System.Drawing.Size(113, 22)
        Me.btnRemoveSystem.Text = "Remove"
        '
        'nodSysIcon
        '
        Me.nodSysIcon.DataPropertyName = "Image"
        Me.nodSysIcon.LeftMargin = 1
        Me.nodSysIcon.ParentColumn = Me.tcSystemName
        '
        'nodSysName
        '
        Me.nodSysName.DataPropertyName = "Name"
        Me.nodSysName.IncrementalSearchEnabled = True
        Me.nodSysName.LeftMargin = 3
        Me.nodSysName.ParentColumn = Me.tcSystemName
        Me.nodSysName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodSysZoneCount
        '
        Me.nodSysZoneCount.DataPropertyName = "ZoneCount"
        Me.nodSysZoneCount.EditEnabled = False
        Me.nodSysZoneCount.IncrementalSearchEnabled = True
        Me.nodSysZoneCount.LeftMargin = 3
        Me.nodSysZoneCount.ParentColumn = Me.tcSystemZoneCount
        Me.nodSysZoneCount.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodSystemType
        '
        Me.nodSystemType.DataPropertyName = "Type"
        Me.nodSystemType.EditEnabled = False
        Me.nodSystemType.IncrementalSearchEnabled = True
        Me.nodSystemType.LeftMargin = 3
        Me.nodSystemType.ParentColumn = Me.tcSystemType
        Me.nodSystemType.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'imgs
        '
        Me.imgs.ImageStream = CType(resources.GetObject("imgs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgs.TransparentColor = System.Drawing.Color.Transparent
        Me.imgs.Images.SetKeyName(0, "zone")
        Me.imgs.Images.SetKeyName(1, "zonegroup")
        Me.imgs.Images.SetKeyName(2, "system")
        '
        'pnlStageZones
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlpStage1)
        Me.Name = "pnlStageZones"
        Me.Size = New System.Drawing.Size(693, 463)
        Me.tlpStage1.ResumeLayout(False)
        Me.grpZones.ResumeLayout(False)
        Me.tlpZones.ResumeLayout(False)
        Me.tlpZones.PerformLayout()
        Me.tsZones.ResumeLayout(False)
        Me.tsZones.PerformLayout()
        Me.grpSystems.ResumeLayout(False)
        Me.tlpSystems.ResumeLayout(False)
        Me.tlpSystems.PerformLayout()
        Me.tsSystems.ResumeLayout(False)
        Me.tsSystems.PerformLayout()
        Me.mnuSystems.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvwZones As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tlpStage1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpZones As System.Windows.Forms.GroupBox
    Friend WithEvents tlpZones As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tsZones As System.Windows.Forms.ToolStrip
    Friend WithEvents btnExpandZones As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCollapseZones As System.Windows.Forms.ToolStripButton
    Friend WithEvents grpSystems As System.Windows.Forms.GroupBox
    Friend WithEvents tlpSystems As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tsSystems As System.Windows.Forms.ToolStrip
    Friend WithEvents tvwSystems As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcZones As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodZonIcon As NodeIcon
    Friend WithEvents nodZonText As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcSystemName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcSystemZoneCount As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcSystemType As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodSysIcon As NodeIcon
    Friend WithEvents nodSysName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodSysZoneCount As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents imgs As System.Windows.Forms.ImageList
    Friend WithEvents stSepZones2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnRefreshZones As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnNewSys As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRemSys As System.Windows.Forms.ToolStripButton
    Friend WithEvents stSepSys As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSysExpand As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSysCollapse As System.Windows.Forms.ToolStripButton
    Friend WithEvents stSepSys2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnSysRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuSystems As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnRemoveSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents nodSystemType As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tscAddBy As System.Windows.Forms.ToolStripComboBox

End Class
