<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), _
System.Runtime.InteropServices.ComVisible(False)> _
Partial Class pnlStageDHWCircs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlStageDHWCircs))
        Me.tlpStage3 = New System.Windows.Forms.TableLayoutPanel()
        Me.grpComponents = New System.Windows.Forms.GroupBox()
        Me.tlpZones = New System.Windows.Forms.TableLayoutPanel()
        Me.tvwComponents = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcComps = New EDSL.Controls.Tree.TreeColumn()
        Me.nodZonIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodZonText = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.tsComponents = New System.Windows.Forms.ToolStrip()
        Me.btnExpandComps = New System.Windows.Forms.ToolStripButton()
        Me.btnCollapseComps = New System.Windows.Forms.ToolStripButton()
        Me.stSepZones2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRefreshComps = New System.Windows.Forms.ToolStripButton()
        Me.grpCircuits = New System.Windows.Forms.GroupBox()
        Me.tlpSystems = New System.Windows.Forms.TableLayoutPanel()
        Me.tsCircuits = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.BoilerNoTankToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnRemCirc = New System.Windows.Forms.ToolStripButton()
        Me.stSepSys = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCircExpand = New System.Windows.Forms.ToolStripButton()
        Me.btnCircCollapse = New System.Windows.Forms.ToolStripButton()
        Me.stSepSys2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCircRefresh = New System.Windows.Forms.ToolStripButton()
        Me.tvwCircuits = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcCircName = New EDSL.Controls.Tree.TreeColumn()
        Me.tcDetails = New EDSL.Controls.Tree.TreeColumn()
        Me.nodCircIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodCircName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodDetails = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.mnuCircuits = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BoilerNoTankToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BoilerWithTankToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CombinationCircuitsGoHereToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnRemoveSystem = New System.Windows.Forms.ToolStripMenuItem()
        Me.imgs = New System.Windows.Forms.ImageList(Me.components)
        Me.spltStg3 = New System.Windows.Forms.SplitContainer()
        Me.spltCirc = New System.Windows.Forms.SplitContainer()
        Me.circPanel = New TPDx.SystemPanel()
        Me.pgCircuit = New System.Windows.Forms.PropertyGrid()
        Me.tlpStage3.SuspendLayout()
        Me.grpComponents.SuspendLayout()
        Me.tlpZones.SuspendLayout()
        Me.tsComponents.SuspendLayout()
        Me.grpCircuits.SuspendLayout()
        Me.tlpSystems.SuspendLayout()
        Me.tsCircuits.SuspendLayout()
        Me.mnuCircuits.SuspendLayout()
        Me.spltStg3.Panel1.SuspendLayout()
        Me.spltStg3.Panel2.SuspendLayout()
        Me.spltStg3.SuspendLayout()
        Me.spltCirc.Panel1.SuspendLayout()
        Me.spltCirc.Panel2.SuspendLayout()
        Me.spltCirc.SuspendLayout()
        CType(Me.circPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlpStage3
        '
        Me.tlpStage3.ColumnCount = 2
        Me.tlpStage3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStage3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStage3.Controls.Add(Me.grpComponents, 0, 0)
        Me.tlpStage3.Controls.Add(Me.grpCircuits, 1, 0)
        Me.tlpStage3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpStage3.Location = New System.Drawing.Point(0, 0)
        Me.tlpStage3.Name = "tlpStage3"
        Me.tlpStage3.RowCount = 1
        Me.tlpStage3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpStage3.Size = New System.Drawing.Size(996, 380)
        Me.tlpStage3.TabIndex = 1
        '
        'grpComponents
        '
        Me.grpComponents.Controls.Add(Me.tlpZones)
        Me.grpComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpComponents.Location = New System.Drawing.Point(20, 20)
        Me.grpComponents.Margin = New System.Windows.Forms.Padding(20)
        Me.grpComponents.Name = "grpComponents"
        Me.grpComponents.Size = New System.Drawing.Size(458, 340)
        Me.grpComponents.TabIndex = 1
        Me.grpComponents.TabStop = False
        Me.grpComponents.Text = "Unassigned Zones"
        '
        'tlpZones
        '
        Me.tlpZones.ColumnCount = 1
        Me.tlpZones.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpZones.Controls.Add(Me.tvwComponents, 0, 1)
        Me.tlpZones.Controls.Add(Me.tsComponents, 0, 0)
        Me.tlpZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpZones.Location = New System.Drawing.Point(3, 16)
        Me.tlpZones.Name = "tlpZones"
        Me.tlpZones.RowCount = 2
        Me.tlpZones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpZones.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpZones.Size = New System.Drawing.Size(452, 321)
        Me.tlpZones.TabIndex = 0
        '
        'tvwComponents
        '
        Me.tvwComponents.AllowDrop = True
        Me.tvwComponents.BackColor = System.Drawing.SystemColors.Window
        Me.tvwComponents.Columns.Add(Me.tcComps)
        Me.tvwComponents.DefaultToolTipProvider = Nothing
        Me.tvwComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwComponents.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwComponents.FullRowSelect = True
        Me.tvwComponents.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwComponents.Location = New System.Drawing.Point(3, 28)
        Me.tvwComponents.Model = Nothing
        Me.tvwComponents.Name = "tvwComponents"
        Me.tvwComponents.NodeControls.Add(Me.nodZonIcon)
        Me.tvwComponents.NodeControls.Add(Me.nodZonText)
        Me.tvwComponents.SelectedNode = Nothing
        Me.tvwComponents.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwComponents.Size = New System.Drawing.Size(446, 290)
        Me.tvwComponents.TabIndex = 0
        Me.tvwComponents.Text = "Unassigned Zones"
        Me.tvwComponents.UseColumns = True
        '
        'tcComps
        '
        Me.tcComps.Header = "Zones"
        Me.tcComps.Sortable = True
        Me.tcComps.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcComps.TooltipText = Nothing
        Me.tcComps.Width = 200
        '
        'nodZonIcon
        '
        Me.nodZonIcon.DataPropertyName = "Image"
        Me.nodZonIcon.LeftMargin = 1
        Me.nodZonIcon.ParentColumn = Me.tcComps
        '
        'nodZonText
        '
        Me.nodZonText.DataPropertyName = "Text"
        Me.nodZonText.EditEnabled = False
        Me.nodZonText.IncrementalSearchEnabled = True
        Me.nodZonText.LeftMargin = 3
        Me.nodZonText.ParentColumn = Me.tcComps
        Me.nodZonText.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'tsComponents
        '
        Me.tsComponents.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsComponents.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnExpandComps, Me.btnCollapseComps, Me.stSepZones2, Me.btnRefreshComps})
        Me.tsComponents.Location = New System.Drawing.Point(0, 0)
        Me.tsComponents.Name = "tsComponents"
        Me.tsComponents.Size = New System.Drawing.Size(452, 25)
        Me.tsComponents.TabIndex = 1
        Me.tsComponents.Text = "ToolStrip1"
        '
        'btnExpandComps
        '
        Me.btnExpandComps.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnExpandComps.Image = CType(resources.GetObject("btnExpandComps.Image"), System.Drawing.Image)
        Me.btnExpandComps.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnExpandComps.Name = "btnExpandComps"
        Me.btnExpandComps.Size = New System.Drawing.Size(23, 22)
        Me.btnExpandComps.Text = "Expand"
        '
        'btnCollapseComps
        '
        Me.btnCollapseComps.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCollapseComps.Image = CType(resources.GetObject("btnCollapseComps.Image"), System.Drawing.Image)
        Me.btnCollapseComps.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCollapseComps.Name = "btnCollapseComps"
        Me.btnCollapseComps.Size = New System.Drawing.Size(23, 22)
        Me.btnCollapseComps.Text = "Collapse"
        '
        'stSepZones2
        '
        Me.stSepZones2.Name = "stSepZones2"
        Me.stSepZones2.Size = New System.Drawing.Size(6, 25)
        '
        'btnRefreshComps
        '
        Me.btnRefreshComps.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRefreshComps.Image = CType(resources.GetObject("btnRefreshComps.Image"), System.Drawing.Image)
        Me.btnRefreshComps.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRefreshComps.Name = "btnRefreshComps"
        Me.btnRefreshComps.Size = New System.Drawing.Size(23, 22)
        Me.btnRefreshComps.Text = "Refresh"
        '
        'grpCircuits
        '
        Me.grpCircuits.Controls.Add(Me.tlpSystems)
        Me.grpCircuits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpCircuits.Location = New System.Drawing.Point(518, 20)
        Me.grpCircuits.Margin = New System.Windows.Forms.Padding(20)
        Me.grpCircuits.Name = "grpCircuits"
        Me.grpCircuits.Size = New System.Drawing.Size(458, 340)
        Me.grpCircuits.TabIndex = 2
        Me.grpCircuits.TabStop = False
        Me.grpCircuits.Text = "Domestic Hot Water Circuits"
        '
        'tlpSystems
        '
        Me.tlpSystems.ColumnCount = 1
        Me.tlpSystems.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpSystems.Controls.Add(Me.tsCircuits, 0, 0)
        Me.tlpSystems.Controls.Add(Me.tvwCircuits, 0, 1)
        Me.tlpSystems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpSystems.Location = New System.Drawing.Point(3, 16)
        Me.tlpSystems.Name = "tlpSystems"
        Me.tlpSystems.RowCount = 2
        Me.tlpSystems.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpSystems.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpSystems.Size = New System.Drawing.Size(452, 321)
        Me.tlpSystems.TabIndex = 0
        '
        'tsCircuits
        '
        Me.tsCircuits.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsCircuits.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton1, Me.btnRemCirc, Me.stSepSys, Me.btnCircExpand, Me.btnCircCollapse, Me.stSepSys2, Me.btnCircRefresh})
        Me.tsCircuits.Location = New System.Drawing.Point(0, 0)
        Me.tsCircuits.Name = "tsCircuits"
        Me.tsCircuits.Size = New System.Drawing.Size(452, 25)
        Me.tsCircuits.TabIndex = 0
        Me.tsCircuits.Text = "ToolStrip2"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BoilerNoTankToolStripMenuItem})
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButton1.Text = "Add DHW Circuit"
        '
        'BoilerNoTankToolStripMenuItem
        '
        Me.BoilerNoTankToolStripMenuItem.Name = "BoilerNoTankToolStripMenuItem"
        Me.BoilerNoTankToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.BoilerNoTankToolStripMenuItem.Text = "Boiler, No Tank"
        '
        'btnRemCirc
        '
        Me.btnRemCirc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRemCirc.Image = CType(resources.GetObject("btnRemCirc.Image"), System.Drawing.Image)
        Me.btnRemCirc.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemCirc.Name = "btnRemCirc"
        Me.btnRemCirc.Size = New System.Drawing.Size(23, 22)
        Me.btnRemCirc.Text = "ToolStripButton2"
        Me.btnRemCirc.ToolTipText = "Remove DHW Circuit"
        '
        'stSepSys
        '
        Me.stSepSys.Name = "stSepSys"
        Me.stSepSys.Size = New System.Drawing.Size(6, 25)
        '
        'btnCircExpand
        '
        Me.btnCircExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCircExpand.Image = CType(resources.GetObject("btnCircExpand.Image"), System.Drawing.Image)
        Me.btnCircExpand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCircExpand.Name = "btnCircExpand"
        Me.btnCircExpand.Size = New System.Drawing.Size(23, 22)
        Me.btnCircExpand.Text = "ToolStripButton3"
        Me.btnCircExpand.ToolTipText = "Expand"
        '
        'btnCircCollapse
        '
        Me.btnCircCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCircCollapse.Image = CType(resources.GetObject("btnCircCollapse.Image"), System.Drawing.Image)
        Me.btnCircCollapse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCircCollapse.Name = "btnCircCollapse"
        Me.btnCircCollapse.Size = New System.Drawing.Size(23, 22)
        Me.btnCircCollapse.Text = "ToolStripButton4"
        Me.btnCircCollapse.ToolTipText = "Collapse"
        '
        'stSepSys2
        '
        Me.stSepSys2.Name = "stSepSys2"
        Me.stSepSys2.Size = New System.Drawing.Size(6, 25)
        '
        'btnCircRefresh
        '
        Me.btnCircRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCircRefresh.Image = CType(resources.GetObject("btnCircRefresh.Image"), System.Drawing.Image)
        Me.btnCircRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCircRefresh.Name = "btnCircRefresh"
        Me.btnCircRefresh.Size = New System.Drawing.Size(23, 22)
        Me.btnCircRefresh.Text = "ToolStripButton5"
        Me.btnCircRefresh.ToolTipText = "Refresh"
        '
        'tvwCircuits
        '
        Me.tvwCircuits.AllowDrop = True
        Me.tvwCircuits.BackColor = System.Drawing.SystemColors.Window
        Me.tvwCircuits.Columns.Add(Me.tcCircName)
        Me.tvwCircuits.Columns.Add(Me.tcDetails)
        Me.tvwCircuits.DefaultToolTipProvider = Nothing
        Me.tvwCircuits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwCircuits.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwCircuits.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwCircuits.Location = New System.Drawing.Point(3, 28)
        Me.tvwCircuits.Model = Nothing
        Me.tvwCircuits.Name = "tvwCircuits"
        Me.tvwCircuits.NodeControls.Add(Me.nodCircIcon)
        Me.tvwCircuits.NodeControls.Add(Me.nodCircName)
        Me.tvwCircuits.NodeControls.Add(Me.nodDetails)
        Me.tvwCircuits.SelectedNode = Nothing
        Me.tvwCircuits.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwCircuits.Size = New System.Drawing.Size(446, 290)
        Me.tvwCircuits.TabIndex = 1
        Me.tvwCircuits.Text = "Systems"
        Me.tvwCircuits.UseColumns = True
        '
        'tcCircName
        '
        Me.tcCircName.Header = "Circuit Name"
        Me.tcCircName.Sortable = True
        Me.tcCircName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCircName.TooltipText = Nothing
        Me.tcCircName.Width = 150
        '
        'tcDetails
        '
        Me.tcDetails.Header = "Details"
        Me.tcDetails.Sortable = True
        Me.tcDetails.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDetails.TooltipText = Nothing
        Me.tcDetails.Width = 150
        '
        'nodCircIcon
        '
        Me.nodCircIcon.DataPropertyName = "Image"
        Me.nodCircIcon.LeftMargin = 1
        Me.nodCircIcon.ParentColumn = Me.tcCircName
        '
        'nodCircName
        '
        Me.nodCircName.DataPropertyName = "Name"
        Me.nodCircName.EditEnabled = False
        Me.nodCircName.IncrementalSearchEnabled = True
        Me.nodCircName.LeftMargin = 3
        Me.nodCircName.ParentColumn = Me.tcCircName
        Me.nodCircName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodDetails
        '
        Me.nodDetails.DataPropertyName = "Details"
        Me.nodDetails.EditEnabled = False
        Me.nodDetails.IncrementalSearchEnabled = True
        Me.nodDetails.LeftMargin = 3
        Me.nodDetails.ParentColumn = Me.tcDetails
        Me.nodDetails.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'mnuCircuits
        '
        Me.mnuCircuits.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetAsToolStripMenuItem, Me.btnRemoveSystem})
        Me.mnuCircuits.Name = "mnuSystems"
        Me.mnuCircuits.Size = New System.Drawing.Size(118, 48)
        '
        'SetAsToolStripMenuItem
        '
        Me.SetAsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BoilerNoTankToolStripMenuItem1, Me.BoilerWithTankToolStripMenuItem1, Me.ToolStripSeparator1, Me.CombinationCircuitsGoHereToolStripMenuItem1})
        Me.SetAsToolStripMenuItem.Name = "SetAsToolStripMenuItem"
        Me.SetAsToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.SetAsToolStripMenuItem.Text = "Set as..."
        '
        'BoilerNoTankToolStripMenuItem1
        '
        Me.BoilerNoTankToolStripMenuItem1.Name = "BoilerNoTankToolStripMenuItem1"
        Me.BoilerNoTankToolStripMenuItem1.Size = New System.Drawing.Size(228, 22)
        Me.BoilerNoTankToolStripMenuItem1.Text = "Boiler, No Tank"
        '
        'BoilerWithTankToolStripMenuItem1
        '
        Me.BoilerWithTankToolStripMenuItem1.Enabled = False
        Me.BoilerWithTankToolStripMenuItem1.Name = "BoilerWithTankToolStripMenuItem1"
        Me.BoilerWithTankToolStripMenuItem1.Size = New System.Drawing.Size(228, 22)
        Me.BoilerWithTankToolStripMenuItem1.Text = "Boiler, With Tank"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(225, 6)
        '
        'CombinationCircuitsGoHereToolStripMenuItem1
        '
        Me.CombinationCircuitsGoHereToolStripMenuItem1.Enabled = False
        Me.CombinationCircuitsGoHereToolStripMenuItem1.Name = "CombinationCircuitsGoHereToolStripMenuItem1"
        Me.CombinationCircuitsGoHereToolStripMenuItem1.Size = New System.Drawing.Size(228, 22)
        Me.CombinationCircuitsGoHereToolStripMenuItem1.Text = "Combination circuits go here"
        '
        'btnRemoveSystem
        '
        Me.btnRemoveSystem.Name = "btnRemoveSystem"
        Me.btnRemoveSystem.Size = New System.Drawing.Size(117, 22)
        Me.btnRemoveSystem.Text = "Remove"
        '
        'imgs
        '
        Me.imgs.ImageStream = CType(resources.GetObject("imgs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgs.TransparentColor = System.Drawing.Color.Transparent
        Me.imgs.Images.SetKeyName(0, "system")
        Me.imgs.Images.SetKeyName(1, "zone")
        Me.imgs.Images.SetKeyName(2, "dhwcirc")
        Me.imgs.Images.SetKeyName(3, "zload")
        '
        'spltStg3
        '
        Me.spltStg3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spltStg3.Location = New System.Drawing.Point(0, 0)
        Me.spltStg3.Name = "spltStg3"
        Me.spltStg3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltStg3.Panel1
        '
        Me.spltStg3.Panel1.Controls.Add(Me.tlpStage3)
        '
        'spltStg3.Panel2
        '
        Me.spltStg3.Panel2.Controls.Add(Me.spltCirc)
        Me.spltStg3.Size = New System.Drawing.Size(996, 707)
        Me.spltStg3.SplitterDistance = 380
        Me.spltStg3.TabIndex = 2
        '
        'spltCirc
        '
        Me.spltCirc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spltCirc.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.spltCirc.Location = New System.Drawing.Point(0, 0)
        Me.spltCirc.Name = "spltCirc"
        '
        'spltCirc.Panel1
        '
        Me.spltCirc.Panel1.Controls.Add(Me.circPanel)
        '
        'spltCirc.Panel2
        '
        Me.spltCirc.Panel2.Controls.Add(Me.pgCircuit)
        Me.spltCirc.Size = New System.Drawing.Size(996, 323)
        Me.spltCirc.SplitterDistance = 602
        Me.spltCirc.TabIndex = 0
        '
        'circPanel
        '
        Me.circPanel.BackColor = System.Drawing.SystemColors.Window
        Me.circPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.circPanel.Components = Nothing
        Me.circPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.circPanel.Location = New System.Drawing.Point(0, 0)
        Me.circPanel.Name = "circPanel"
        Me.circPanel.SelectedComponent = Nothing
        Me.circPanel.Size = New System.Drawing.Size(602, 323)
        Me.circPanel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.circPanel.TabIndex = 0
        Me.circPanel.TabStop = False
        '
        'pgCircuit
        '
        Me.pgCircuit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgCircuit.Location = New System.Drawing.Point(0, 0)
        Me.pgCircuit.Name = "pgCircuit"
        Me.pgCircuit.Size = New System.Drawing.Size(390, 323)
        Me.pgCircuit.TabIndex = 0
        '
        'pnlStageDHWCircs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.spltStg3)
        Me.Name = "pnlStageDHWCircs"
        Me.Size = New System.Drawing.Size(996, 707)
        Me.tlpStage3.ResumeLayout(False)
        Me.grpComponents.ResumeLayout(False)
        Me.tlpZones.ResumeLayout(False)
        Me.tlpZones.PerformLayout()
        Me.tsComponents.ResumeLayout(False)
        Me.tsComponents.PerformLayout()
        Me.grpCircuits.ResumeLayout(False)
        Me.tlpSystems.ResumeLayout(False)
        Me.tlpSystems.PerformLayout()
        Me.tsCircuits.ResumeLayout(False)
        Me.tsCircuits.PerformLayout()
        Me.mnuCircuits.ResumeLayout(False)
        Me.spltStg3.Panel1.ResumeLayout(False)
        Me.spltStg3.Panel2.ResumeLayout(False)
        Me.spltStg3.ResumeLayout(False)
        Me.spltCirc.Panel1.ResumeLayout(False)
        Me.spltCirc.Panel2.ResumeLayout(False)
        Me.spltCirc.ResumeLayout(False)
        CType(Me.circPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvwComponents As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tlpStage3 As TableLayoutPanel
    Friend WithEvents grpComponents As GroupBox
    Friend WithEvents tlpZones As TableLayoutPanel
    Friend WithEvents tsComponents As ToolStrip
    Friend WithEvents btnExpandComps As ToolStripButton
    Friend WithEvents btnCollapseComps As ToolStripButton
    Friend WithEvents grpCircuits As GroupBox
    Friend WithEvents tlpSystems As TableLayoutPanel
    Friend WithEvents tsCircuits As ToolStrip
    Friend WithEvents tvwCircuits As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcComps As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodZonIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nodZonText As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcCircName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcDetails As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodCircIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nodCircName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodDetails As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents imgs As ImageList
    Friend WithEvents stSepZones2 As ToolStripSeparator
    Friend WithEvents btnRefreshComps As ToolStripButton
    Friend WithEvents btnRemCirc As ToolStripButton
    Friend WithEvents stSepSys As ToolStripSeparator
    Friend WithEvents btnCircExpand As ToolStripButton
    Friend WithEvents btnCircCollapse As ToolStripButton
    Friend WithEvents stSepSys2 As ToolStripSeparator
    Friend WithEvents btnCircRefresh As ToolStripButton
    Friend WithEvents mnuCircuits As ContextMenuStrip
    Friend WithEvents btnRemoveSystem As ToolStripMenuItem
    Friend WithEvents spltStg3 As SplitContainer
    Friend WithEvents spltCirc As SplitContainer
    Friend WithEvents circPanel As SystemPanel
    Friend WithEvents pgCircuit As PropertyGrid
    Friend WithEvents ToolStripDropDownButton1 As ToolStripDropDownButton
    Friend WithEvents BoilerNoTankToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetAsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BoilerNoTankToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents BoilerWithTankToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents CombinationCircuitsGoHereToolStripMenuItem1 As ToolStripMenuItem
End Class
