Imports EDSL.Controls.Tree

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class pnlStageRenewables
    Inherits pnlBase

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlStageRenewables))
        Me.tlpStage3 = New System.Windows.Forms.TableLayoutPanel()
        Me.grpComponents = New System.Windows.Forms.GroupBox()
        Me.tlpZones = New System.Windows.Forms.TableLayoutPanel()
        Me.tvwComponents = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcComps = New EDSL.Controls.Tree.TreeColumn()
        Me.tcArea = New EDSL.Controls.Tree.TreeColumn()
        Me.tcBEName = New EDSL.Controls.Tree.TreeColumn()
        Me.nodZonIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodZonText = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodPV = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodSHW = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodArea = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodBE = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.tsComponents = New System.Windows.Forms.ToolStrip()
        Me.btnExpandComps = New System.Windows.Forms.ToolStripButton()
        Me.btnCollapseComps = New System.Windows.Forms.ToolStripButton()
        Me.stSepZones2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRefreshComps = New System.Windows.Forms.ToolStripButton()
        Me.grpCircuits = New System.Windows.Forms.GroupBox()
        Me.tlpSystems = New System.Windows.Forms.TableLayoutPanel()
        Me.tsCircuits = New System.Windows.Forms.ToolStrip()
        Me.tsPVAdd = New System.Windows.Forms.ToolStripButton()
        Me.btnNewTurbine = New System.Windows.Forms.ToolStripButton()
        Me.btnRemCirc = New System.Windows.Forms.ToolStripButton()
        Me.stSepSys = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCircExpand = New System.Windows.Forms.ToolStripButton()
        Me.btnCircCollapse = New System.Windows.Forms.ToolStripButton()
        Me.stSepSys2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCircRefresh = New System.Windows.Forms.ToolStripButton()
        Me.tvwCircuits = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcCircName = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCircType = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn1 = New EDSL.Controls.Tree.TreeColumn()
        Me.mnuCircuits = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ElectricalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PVPanelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TurbineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRemoveSystem = New System.Windows.Forms.ToolStripMenuItem()
        Me.nodCircIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodCircName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodDetails = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodDetails2 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodZoneName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodType = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodBE2 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.imgs = New System.Windows.Forms.ImageList(Me.components)
        Me.spltStg3 = New System.Windows.Forms.SplitContainer()
        Me.spltCirc = New System.Windows.Forms.SplitContainer()
        Me.circPanel = New TPDx2021.SystemPanel()
        Me.pgCircuit = New System.Windows.Forms.PropertyGrid()
        Me.tcPVIrr = New EDSL.Controls.Tree.TreeColumn()
        Me.tcPVEff = New EDSL.Controls.Tree.TreeColumn()
        Me.nodPVIrra = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodPVEffi = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.tcTurbSpeed = New EDSL.Controls.Tree.TreeColumn()
        Me.tcTurbEff = New EDSL.Controls.Tree.TreeColumn()
        Me.nodTurbSpeed = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodTurbEff = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodPVIrr = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodPVEff = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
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
        Me.tlpStage3.Size = New System.Drawing.Size(996, 500)
        Me.tlpStage3.TabIndex = 1
        '
        'grpComponents
        '
        Me.grpComponents.Controls.Add(Me.tlpZones)
        Me.grpComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpComponents.Location = New System.Drawing.Point(20, 20)
        Me.grpComponents.Margin = New System.Windows.Forms.Padding(20)
        Me.grpComponents.Name = "grpComponents"
        Me.grpComponents.Size = New System.Drawing.Size(458, 460)
        Me.grpComponents.TabIndex = 1
        Me.grpComponents.TabStop = False
        Me.grpComponents.Text = "Eligible Surfaces"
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
        Me.tlpZones.Size = New System.Drawing.Size(452, 441)
        Me.tlpZones.TabIndex = 0
        '
        'tvwComponents
        '
        Me.tvwComponents.AllowDrop = True
        Me.tvwComponents.BackColor = System.Drawing.SystemColors.Window
        Me.tvwComponents.Columns.Add(Me.tcComps)
        Me.tvwComponents.Columns.Add(Me.tcArea)
        Me.tvwComponents.Columns.Add(Me.tcBEName)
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
        Me.tvwComponents.NodeControls.Add(Me.nodPV)
        Me.tvwComponents.NodeControls.Add(Me.nodSHW)
        Me.tvwComponents.NodeControls.Add(Me.nodArea)
        Me.tvwComponents.NodeControls.Add(Me.nodBE)
        Me.tvwComponents.SelectedNode = Nothing
        Me.tvwComponents.Size = New System.Drawing.Size(446, 410)
        Me.tvwComponents.TabIndex = 0
        Me.tvwComponents.UseColumns = True
        '
        'tcComps
        '
        Me.tcComps.Header = "Surfaces"
        Me.tcComps.Sortable = True
        Me.tcComps.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcComps.TooltipText = Nothing
        Me.tcComps.Width = 200
        '
        'tcArea
        '
        Me.tcArea.Header = "Area (m²)"
        Me.tcArea.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcArea.TooltipText = Nothing
        Me.tcArea.Width = 100
        '
        'tcBEName
        '
        Me.tcBEName.Header = "Building Element"
        Me.tcBEName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcBEName.TooltipText = Nothing
        Me.tcBEName.Width = 100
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
        'nodPV
        '
        Me.nodPV.DataPropertyName = "PVImg"
        Me.nodPV.LeftMargin = 1
        Me.nodPV.ParentColumn = Nothing
        '
        'nodSHW
        '
        Me.nodSHW.DataPropertyName = "SHWImg"
        Me.nodSHW.LeftMargin = 1
        Me.nodSHW.ParentColumn = Nothing
        '
        'nodArea
        '
        Me.nodArea.DataPropertyName = "Area"
        Me.nodArea.EditEnabled = False
        Me.nodArea.IncrementalSearchEnabled = True
        Me.nodArea.LeftMargin = 3
        Me.nodArea.ParentColumn = Me.tcArea
        '
        'nodBE
        '
        Me.nodBE.DataPropertyName = "BEName"
        Me.nodBE.EditEnabled = False
        Me.nodBE.IncrementalSearchEnabled = True
        Me.nodBE.LeftMargin = 3
        Me.nodBE.ParentColumn = Me.tcBEName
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
        Me.grpCircuits.Size = New System.Drawing.Size(458, 460)
        Me.grpCircuits.TabIndex = 2
        Me.grpCircuits.TabStop = False
        Me.grpCircuits.Text = "Renewable Energy Sources"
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
        Me.tlpSystems.Size = New System.Drawing.Size(452, 441)
        Me.tlpSystems.TabIndex = 0
        '
        'tsCircuits
        '
        Me.tsCircuits.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsCircuits.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsPVAdd, Me.btnNewTurbine, Me.btnRemCirc, Me.stSepSys, Me.btnCircExpand, Me.btnCircCollapse, Me.stSepSys2, Me.btnCircRefresh})
        Me.tsCircuits.Location = New System.Drawing.Point(0, 0)
        Me.tsCircuits.Name = "tsCircuits"
        Me.tsCircuits.Size = New System.Drawing.Size(452, 25)
        Me.tsCircuits.TabIndex = 0
        Me.tsCircuits.Text = "ToolStrip2"
        '
        'tsPVAdd
        '
        Me.tsPVAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsPVAdd.Image = CType(resources.GetObject("tsPVAdd.Image"), System.Drawing.Image)
        Me.tsPVAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsPVAdd.Name = "tsPVAdd"
        Me.tsPVAdd.Size = New System.Drawing.Size(23, 22)
        Me.tsPVAdd.Text = "Add a PV Panel"
        '
        'btnNewTurbine
        '
        Me.btnNewTurbine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnNewTurbine.Image = CType(resources.GetObject("btnNewTurbine.Image"), System.Drawing.Image)
        Me.btnNewTurbine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNewTurbine.Name = "btnNewTurbine"
        Me.btnNewTurbine.Size = New System.Drawing.Size(23, 22)
        Me.btnNewTurbine.Text = "ToolStripButton1"
        Me.btnNewTurbine.ToolTipText = "Add a Turbine"
        '
        'btnRemCirc
        '
        Me.btnRemCirc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRemCirc.Image = CType(resources.GetObject("btnRemCirc.Image"), System.Drawing.Image)
        Me.btnRemCirc.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRemCirc.Name = "btnRemCirc"
        Me.btnRemCirc.Size = New System.Drawing.Size(23, 22)
        Me.btnRemCirc.Text = "ToolStripButton2"
        Me.btnRemCirc.ToolTipText = "Remove Renewable"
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
        Me.tvwCircuits.Columns.Add(Me.tcCircType)
        Me.tvwCircuits.Columns.Add(Me.TreeColumn1)
        Me.tvwCircuits.ContextMenuStrip = Me.mnuCircuits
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
        Me.tvwCircuits.NodeControls.Add(Me.nodDetails2)
        Me.tvwCircuits.NodeControls.Add(Me.nodZoneName)
        Me.tvwCircuits.NodeControls.Add(Me.nodType)
        Me.tvwCircuits.NodeControls.Add(Me.nodBE2)
        Me.tvwCircuits.SelectedNode = Nothing
        Me.tvwCircuits.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwCircuits.Size = New System.Drawing.Size(446, 410)
        Me.tvwCircuits.TabIndex = 1
        Me.tvwCircuits.UseColumns = True
        '
        'tcCircName
        '
        Me.tcCircName.Header = "Source Name"
        Me.tcCircName.Sortable = True
        Me.tcCircName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCircName.TooltipText = Nothing
        Me.tcCircName.Width = 250
        '
        'tcCircType
        '
        Me.tcCircType.Header = "Area (m²)"
        Me.tcCircType.Sortable = True
        Me.tcCircType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCircType.TooltipText = Nothing
        Me.tcCircType.Width = 100
        '
        'TreeColumn1
        '
        Me.TreeColumn1.Header = "Building Element"
        Me.TreeColumn1.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn1.TooltipText = Nothing
        Me.TreeColumn1.Width = 100
        '
        'mnuCircuits
        '
        Me.mnuCircuits.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ElectricalToolStripMenuItem, Me.ToolStripSeparator1, Me.btnRemoveSystem})
        Me.mnuCircuits.Name = "mnuSystems"
        Me.mnuCircuits.Size = New System.Drawing.Size(118, 54)
        '
        'ElectricalToolStripMenuItem
        '
        Me.ElectricalToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PVPanelToolStripMenuItem, Me.TurbineToolStripMenuItem})
        Me.ElectricalToolStripMenuItem.Name = "ElectricalToolStripMenuItem"
        Me.ElectricalToolStripMenuItem.Size = New System.Drawing.Size(117, 22)
        Me.ElectricalToolStripMenuItem.Text = "New"
        '
        'PVPanelToolStripMenuItem
        '
        Me.PVPanelToolStripMenuItem.Name = "PVPanelToolStripMenuItem"
        Me.PVPanelToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.PVPanelToolStripMenuItem.Text = "PV Panel"
        '
        'TurbineToolStripMenuItem
        '
        Me.TurbineToolStripMenuItem.Name = "TurbineToolStripMenuItem"
        Me.TurbineToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.TurbineToolStripMenuItem.Text = "Turbine"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(114, 6)
        '
        'btnRemoveSystem
        '
        Me.btnRemoveSystem.Name = "btnRemoveSystem"
        Me.btnRemoveSystem.Size = New System.Drawing.Size(117, 22)
        Me.btnRemoveSystem.Text = "Remove"
        '
        'nodCircIcon
        '
        Me.nodCircIcon.DataPropertyName = "Image"
        Me.nodCircIcon.LeftMargin = 1
        Me.nodCircIcon.ParentColumn = Me.tcCircName
        '
        'nodCircName
        '
        Me.nodCircName.DataPropertyName = "Text"
        Me.nodCircName.EditEnabled = False
        Me.nodCircName.IncrementalSearchEnabled = True
        Me.nodCircName.LeftMargin = 3
        Me.nodCircName.ParentColumn = Me.tcCircName
        Me.nodCircName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodDetails
        '
        Me.nodDetails.DataPropertyName = "SystemName"
        Me.nodDetails.EditEnabled = False
        Me.nodDetails.IncrementalSearchEnabled = True
        Me.nodDetails.LeftMargin = 3
        Me.nodDetails.ParentColumn = Nothing
        Me.nodDetails.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodDetails2
        '
        Me.nodDetails2.DataPropertyName = "ZoneName"
        Me.nodDetails2.EditEnabled = False
        Me.nodDetails2.IncrementalSearchEnabled = True
        Me.nodDetails2.LeftMargin = 3
        Me.nodDetails2.ParentColumn = Nothing
        Me.nodDetails2.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodZoneName
        '
        Me.nodZoneName.DataPropertyName = "ZoneName"
        Me.nodZoneName.EditEnabled = False
        Me.nodZoneName.IncrementalSearchEnabled = True
        Me.nodZoneName.LeftMargin = 3
        Me.nodZoneName.ParentColumn = Me.tcCircName
        '
        'nodType
        '
        Me.nodType.DataPropertyName = "Area"
        Me.nodType.EditEnabled = False
        Me.nodType.IncrementalSearchEnabled = True
        Me.nodType.LeftMargin = 3
        Me.nodType.ParentColumn = Me.tcCircType
        Me.nodType.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodBE2
        '
        Me.nodBE2.DataPropertyName = "BEName"
        Me.nodBE2.EditEnabled = False
        Me.nodBE2.IncrementalSearchEnabled = True
        Me.nodBE2.LeftMargin = 3
        Me.nodBE2.ParentColumn = Me.TreeColumn1
        '
        'imgs
        '
        Me.imgs.ImageStream = CType(resources.GetObject("imgs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgs.TransparentColor = System.Drawing.Color.Transparent
        Me.imgs.Images.SetKeyName(0, "zone")
        Me.imgs.Images.SetKeyName(1, "turbine")
        Me.imgs.Images.SetKeyName(2, "surface")
        Me.imgs.Images.SetKeyName(3, "tick")
        Me.imgs.Images.SetKeyName(4, "cross")
        Me.imgs.Images.SetKeyName(5, "pv")
        Me.imgs.Images.SetKeyName(6, "shw")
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
        Me.spltStg3.SplitterDistance = 500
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
        Me.spltCirc.Size = New System.Drawing.Size(996, 203)
        Me.spltCirc.SplitterDistance = 607
        Me.spltCirc.TabIndex = 1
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
        Me.circPanel.Size = New System.Drawing.Size(607, 203)
        Me.circPanel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.circPanel.TabIndex = 0
        Me.circPanel.TabStop = False
        '
        'pgCircuit
        '
        Me.pgCircuit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgCircuit.HelpVisible = False
        Me.pgCircuit.Location = New System.Drawing.Point(0, 0)
        Me.pgCircuit.Name = "pgCircuit"
        Me.pgCircuit.Size = New System.Drawing.Size(385, 203)
        Me.pgCircuit.TabIndex = 0
        '
        'tcPVIrr
        '
        Me.tcPVIrr.Header = "Irradiance (W/m²)"
        Me.tcPVIrr.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcPVIrr.TooltipText = Nothing
        Me.tcPVIrr.Width = 70
        '
        'tcPVEff
        '
        Me.tcPVEff.Header = "Efficiency (%)"
        Me.tcPVEff.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcPVEff.TooltipText = Nothing
        Me.tcPVEff.Width = 60
        '
        'nodPVIrra
        '
        Me.nodPVIrra.DataPropertyName = "X"
        Me.nodPVIrra.EditOnClick = True
        Me.nodPVIrra.IncrementalSearchEnabled = True
        Me.nodPVIrra.LeftMargin = 3
        Me.nodPVIrra.ParentColumn = Me.tcPVIrr
        '
        'nodPVEffi
        '
        Me.nodPVEffi.DataPropertyName = "Y"
        Me.nodPVEffi.EditOnClick = True
        Me.nodPVEffi.IncrementalSearchEnabled = True
        Me.nodPVEffi.LeftMargin = 3
        Me.nodPVEffi.ParentColumn = Me.tcPVEff
        '
        'tcTurbSpeed
        '
        Me.tcTurbSpeed.Header = "Wind Speed (m/s)"
        Me.tcTurbSpeed.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcTurbSpeed.TooltipText = Nothing
        Me.tcTurbSpeed.Width = 70
        '
        'tcTurbEff
        '
        Me.tcTurbEff.Header = "Efficiency (%)"
        Me.tcTurbEff.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcTurbEff.TooltipText = Nothing
        Me.tcTurbEff.Width = 60
        '
        'nodTurbSpeed
        '
        Me.nodTurbSpeed.DataPropertyName = "X"
        Me.nodTurbSpeed.EditOnClick = True
        Me.nodTurbSpeed.IncrementalSearchEnabled = True
        Me.nodTurbSpeed.LeftMargin = 3
        Me.nodTurbSpeed.ParentColumn = Me.tcTurbSpeed
        '
        'nodTurbEff
        '
        Me.nodTurbEff.DataPropertyName = "Y"
        Me.nodTurbEff.EditOnClick = True
        Me.nodTurbEff.IncrementalSearchEnabled = True
        Me.nodTurbEff.LeftMargin = 3
        Me.nodTurbEff.ParentColumn = Me.tcTurbEff
        '
        'nodPVIrr
        '
        Me.nodPVIrr.DataPropertyName = "X"
        Me.nodPVIrr.EditOnClick = True
        Me.nodPVIrr.IncrementalSearchEnabled = True
        Me.nodPVIrr.LeftMargin = 3
        Me.nodPVIrr.ParentColumn = Nothing
        '
        'nodPVEff
        '
        Me.nodPVEff.DataPropertyName = "Y"
        Me.nodPVEff.EditOnClick = True
        Me.nodPVEff.IncrementalSearchEnabled = True
        Me.nodPVEff.LeftMargin = 3
        Me.nodPVEff.ParentColumn = Nothing
        '
        'pnlStageRenewables
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.spltStg3)
        Me.Name = "pnlStageRenewables"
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

    Friend WithEvents tvwComponents As TreeViewAdv
    Friend WithEvents tlpStage3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpComponents As System.Windows.Forms.GroupBox
    Friend WithEvents tlpZones As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tsComponents As System.Windows.Forms.ToolStrip
    Friend WithEvents btnExpandComps As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCollapseComps As System.Windows.Forms.ToolStripButton
    Friend WithEvents grpCircuits As System.Windows.Forms.GroupBox
    Friend WithEvents tlpSystems As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tsCircuits As System.Windows.Forms.ToolStrip
    Friend WithEvents tvwCircuits As TreeViewAdv
    Friend WithEvents tcComps As TreeColumn
    Friend WithEvents nodZonIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nodZonText As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcCircName As TreeColumn
    Friend WithEvents tcCircType As TreeColumn
    Friend WithEvents nodCircIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nodCircName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodDetails As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents imgs As ImageList
    Friend WithEvents stSepZones2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnRefreshComps As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRemCirc As System.Windows.Forms.ToolStripButton
    Friend WithEvents stSepSys As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnCircExpand As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCircCollapse As System.Windows.Forms.ToolStripButton
    Friend WithEvents stSepSys2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnCircRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuCircuits As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents btnRemoveSystem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents spltStg3 As System.Windows.Forms.SplitContainer
    Friend WithEvents ElectricalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents nodDetails2 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents btnNewTurbine As System.Windows.Forms.ToolStripButton
    Friend WithEvents tcArea As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcBEName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodPV As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nodSHW As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents tsPVAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents PVPanelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TurbineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents nodZoneName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodType As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodPVIrr As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodPVEff As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcPVIrr As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcPVEff As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodPVIrra As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodPVEffi As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcTurbSpeed As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcTurbEff As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodTurbSpeed As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodTurbEff As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents spltCirc As System.Windows.Forms.SplitContainer
    Friend WithEvents circPanel As SystemPanel
    Friend WithEvents pgCircuit As System.Windows.Forms.PropertyGrid
    Friend WithEvents nodArea As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodBE As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents TreeColumn1 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodBE2 As EDSL.Controls.Tree.NodeControls.NodeTextBox
End Class
