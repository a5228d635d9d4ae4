<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Cleans up any resources being used.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing Then
				If Not (components Is Nothing) Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try

	End Sub

	''' <summary>
	''' Windows Forms Designer support.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditUndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditRedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecolourSourceT3dToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.GenerateInputSummaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateSystemAndPlantSummaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Criterion3CheckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoneAndSystemAssignmentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DocumentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DevSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllowMultipleInstancesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SkipFlowSizingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.spltMain = New System.Windows.Forms.SplitContainer()
        Me.spltLeft = New System.Windows.Forms.SplitContainer()
        Me.grpPage = New System.Windows.Forms.GroupBox()
        Me.lstPages = New System.Windows.Forms.ListView()
        Me.colPage = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.grpFiles = New System.Windows.Forms.GroupBox()
        Me.tlpLeftLower = New System.Windows.Forms.TableLayoutPanel()
        Me.tsFiles = New System.Windows.Forms.ToolStrip()
        Me.tsExpand = New System.Windows.Forms.ToolStripButton()
        Me.tsCollapse = New System.Windows.Forms.ToolStripButton()
        Me.tsSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsRefresh = New System.Windows.Forms.ToolStripButton()
        Me.tsVerifyPaths = New System.Windows.Forms.ToolStripButton()
        Me.tvwFiles = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcName = New EDSL.Controls.Tree.TreeColumn()
        Me.nIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nMod = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.PnlDefault1 = New UKBRStudio.pnlDefault()
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyRunToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClearRunsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportAllToPdfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportAllToExcelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.spltMain.Panel1.SuspendLayout()
        Me.spltMain.Panel2.SuspendLayout()
        Me.spltMain.SuspendLayout()
        Me.spltLeft.Panel1.SuspendLayout()
        Me.spltLeft.Panel2.SuspendLayout()
        Me.spltLeft.SuspendLayout()
        Me.grpPage.SuspendLayout()
        Me.grpFiles.SuspendLayout()
        Me.tlpLeftLower.SuspendLayout()
        Me.tsFiles.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem, Me.DevSettingsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1008, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.ToolStripMenuItem1, Me.SaveToolStripMenuItem, Me.ToolStripMenuItem2, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Image = CType(resources.GetObject("NewToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.NewToolStripMenuItem.Text = "New"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Image = CType(resources.GetObject("OpenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(135, 6)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Image = CType(resources.GetObject("SaveToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(135, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Image = CType(resources.GetObject("ExitToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditUndoToolStripMenuItem, Me.EditRedoToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "Edit"
        Me.EditToolStripMenuItem.Visible = False
        '
        'EditUndoToolStripMenuItem
        '
        Me.EditUndoToolStripMenuItem.Enabled = False
        Me.EditUndoToolStripMenuItem.Name = "EditUndoToolStripMenuItem"
        Me.EditUndoToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.EditUndoToolStripMenuItem.Text = "Undo"
        '
        'EditRedoToolStripMenuItem
        '
        Me.EditRedoToolStripMenuItem.Enabled = False
        Me.EditRedoToolStripMenuItem.Name = "EditRedoToolStripMenuItem"
        Me.EditRedoToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.EditRedoToolStripMenuItem.Text = "Redo"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem, Me.RecolourSourceT3dToolStripMenuItem, Me.ToolStripSeparator1, Me.GenerateInputSummaryToolStripMenuItem, Me.GenerateSystemAndPlantSummaryToolStripMenuItem, Me.Criterion3CheckToolStripMenuItem, Me.ZoneAndSystemAssignmentsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Image = CType(resources.GetObject("OptionsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(269, 22)
        Me.OptionsToolStripMenuItem.Text = "Options..."
        '
        'RecolourSourceT3dToolStripMenuItem
        '
        Me.RecolourSourceT3dToolStripMenuItem.Enabled = False
        Me.RecolourSourceT3dToolStripMenuItem.Image = CType(resources.GetObject("RecolourSourceT3dToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RecolourSourceT3dToolStripMenuItem.Name = "RecolourSourceT3dToolStripMenuItem"
        Me.RecolourSourceT3dToolStripMenuItem.Size = New System.Drawing.Size(269, 22)
        Me.RecolourSourceT3dToolStripMenuItem.Text = "Recolour source t3d"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(266, 6)
        '
        'GenerateInputSummaryToolStripMenuItem
        '
        Me.GenerateInputSummaryToolStripMenuItem.Enabled = False
        Me.GenerateInputSummaryToolStripMenuItem.Image = CType(resources.GetObject("GenerateInputSummaryToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GenerateInputSummaryToolStripMenuItem.Name = "GenerateInputSummaryToolStripMenuItem"
        Me.GenerateInputSummaryToolStripMenuItem.Size = New System.Drawing.Size(269, 22)
        Me.GenerateInputSummaryToolStripMenuItem.Text = "Generate Input Summary"
        '
        'GenerateSystemAndPlantSummaryToolStripMenuItem
        '
        Me.GenerateSystemAndPlantSummaryToolStripMenuItem.Enabled = False
        Me.GenerateSystemAndPlantSummaryToolStripMenuItem.Image = CType(resources.GetObject("GenerateSystemAndPlantSummaryToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GenerateSystemAndPlantSummaryToolStripMenuItem.Name = "GenerateSystemAndPlantSummaryToolStripMenuItem"
        Me.GenerateSystemAndPlantSummaryToolStripMenuItem.Size = New System.Drawing.Size(269, 22)
        Me.GenerateSystemAndPlantSummaryToolStripMenuItem.Text = "Generate System and Plant Summary"
        '
        'Criterion3CheckToolStripMenuItem
        '
        Me.Criterion3CheckToolStripMenuItem.Enabled = False
        Me.Criterion3CheckToolStripMenuItem.Image = CType(resources.GetObject("Criterion3CheckToolStripMenuItem.Image"), System.Drawing.Image)
        Me.Criterion3CheckToolStripMenuItem.Name = "Criterion3CheckToolStripMenuItem"
        Me.Criterion3CheckToolStripMenuItem.Size = New System.Drawing.Size(269, 22)
        Me.Criterion3CheckToolStripMenuItem.Text = "Criterion 3 Check"
        Me.Criterion3CheckToolStripMenuItem.Visible = False
        '
        'ZoneAndSystemAssignmentsToolStripMenuItem
        '
        Me.ZoneAndSystemAssignmentsToolStripMenuItem.Enabled = False
        Me.ZoneAndSystemAssignmentsToolStripMenuItem.Image = CType(resources.GetObject("ZoneAndSystemAssignmentsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ZoneAndSystemAssignmentsToolStripMenuItem.Name = "ZoneAndSystemAssignmentsToolStripMenuItem"
        Me.ZoneAndSystemAssignmentsToolStripMenuItem.Size = New System.Drawing.Size(269, 22)
        Me.ZoneAndSystemAssignmentsToolStripMenuItem.Text = "Zone and System Assignments"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DocumentationToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'DocumentationToolStripMenuItem
        '
        Me.DocumentationToolStripMenuItem.Image = CType(resources.GetObject("DocumentationToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DocumentationToolStripMenuItem.Name = "DocumentationToolStripMenuItem"
        Me.DocumentationToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.DocumentationToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.DocumentationToolStripMenuItem.Text = "Documentation"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Image = CType(resources.GetObject("AboutToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'DevSettingsToolStripMenuItem
        '
        Me.DevSettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllowMultipleInstancesToolStripMenuItem, Me.SkipFlowSizingToolStripMenuItem})
        Me.DevSettingsToolStripMenuItem.Name = "DevSettingsToolStripMenuItem"
        Me.DevSettingsToolStripMenuItem.Size = New System.Drawing.Size(84, 20)
        Me.DevSettingsToolStripMenuItem.Text = "Dev Settings"
        Me.DevSettingsToolStripMenuItem.Visible = False
        '
        'AllowMultipleInstancesToolStripMenuItem
        '
        Me.AllowMultipleInstancesToolStripMenuItem.Name = "AllowMultipleInstancesToolStripMenuItem"
        Me.AllowMultipleInstancesToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.AllowMultipleInstancesToolStripMenuItem.Text = "Allow Multiple Instances"
        '
        'SkipFlowSizingToolStripMenuItem
        '
        Me.SkipFlowSizingToolStripMenuItem.Name = "SkipFlowSizingToolStripMenuItem"
        Me.SkipFlowSizingToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.SkipFlowSizingToolStripMenuItem.Text = "Skip Flow Sizing"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'spltMain
        '
        Me.spltMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spltMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltMain.Location = New System.Drawing.Point(0, 24)
        Me.spltMain.Name = "spltMain"
        '
        'spltMain.Panel1
        '
        Me.spltMain.Panel1.Controls.Add(Me.spltLeft)
        '
        'spltMain.Panel2
        '
        Me.spltMain.Panel2.Controls.Add(Me.PnlDefault1)
        Me.spltMain.Size = New System.Drawing.Size(1008, 686)
        Me.spltMain.SplitterDistance = 240
        Me.spltMain.TabIndex = 6
        '
        'spltLeft
        '
        Me.spltLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spltLeft.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.spltLeft.Location = New System.Drawing.Point(0, 0)
        Me.spltLeft.Name = "spltLeft"
        Me.spltLeft.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spltLeft.Panel1
        '
        Me.spltLeft.Panel1.Controls.Add(Me.grpPage)
        '
        'spltLeft.Panel2
        '
        Me.spltLeft.Panel2.Controls.Add(Me.grpFiles)
        Me.spltLeft.Size = New System.Drawing.Size(240, 686)
        Me.spltLeft.SplitterDistance = 317
        Me.spltLeft.TabIndex = 0
        '
        'grpPage
        '
        Me.grpPage.Controls.Add(Me.lstPages)
        Me.grpPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpPage.Location = New System.Drawing.Point(0, 0)
        Me.grpPage.Name = "grpPage"
        Me.grpPage.Size = New System.Drawing.Size(240, 317)
        Me.grpPage.TabIndex = 0
        Me.grpPage.TabStop = False
        Me.grpPage.Text = "Navigation"
        '
        'lstPages
        '
        Me.lstPages.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colPage})
        Me.lstPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPages.FullRowSelect = True
        Me.lstPages.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstPages.HideSelection = False
        Me.lstPages.Location = New System.Drawing.Point(3, 16)
        Me.lstPages.MultiSelect = False
        Me.lstPages.Name = "lstPages"
        Me.lstPages.Size = New System.Drawing.Size(234, 298)
        Me.lstPages.TabIndex = 0
        Me.lstPages.UseCompatibleStateImageBehavior = False
        Me.lstPages.View = System.Windows.Forms.View.Details
        '
        'colPage
        '
        Me.colPage.Text = "Page"
        Me.colPage.Width = 250
        '
        'grpFiles
        '
        Me.grpFiles.Controls.Add(Me.tlpLeftLower)
        Me.grpFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpFiles.Location = New System.Drawing.Point(0, 0)
        Me.grpFiles.Name = "grpFiles"
        Me.grpFiles.Size = New System.Drawing.Size(240, 365)
        Me.grpFiles.TabIndex = 1
        Me.grpFiles.TabStop = False
        Me.grpFiles.Text = "Files"
        '
        'tlpLeftLower
        '
        Me.tlpLeftLower.ColumnCount = 1
        Me.tlpLeftLower.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpLeftLower.Controls.Add(Me.tsFiles, 0, 0)
        Me.tlpLeftLower.Controls.Add(Me.tvwFiles, 0, 1)
        Me.tlpLeftLower.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpLeftLower.Location = New System.Drawing.Point(3, 16)
        Me.tlpLeftLower.Name = "tlpLeftLower"
        Me.tlpLeftLower.RowCount = 2
        Me.tlpLeftLower.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpLeftLower.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpLeftLower.Size = New System.Drawing.Size(234, 346)
        Me.tlpLeftLower.TabIndex = 0
        '
        'tsFiles
        '
        Me.tsFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tsFiles.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsExpand, Me.tsCollapse, Me.tsSep1, Me.tsRefresh, Me.tsVerifyPaths})
        Me.tsFiles.Location = New System.Drawing.Point(0, 0)
        Me.tsFiles.Name = "tsFiles"
        Me.tsFiles.Size = New System.Drawing.Size(234, 30)
        Me.tsFiles.TabIndex = 0
        Me.tsFiles.Text = "ToolStrip1"
        '
        'tsExpand
        '
        Me.tsExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsExpand.Image = CType(resources.GetObject("tsExpand.Image"), System.Drawing.Image)
        Me.tsExpand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsExpand.Name = "tsExpand"
        Me.tsExpand.Size = New System.Drawing.Size(23, 27)
        Me.tsExpand.Text = "Expand All"
        '
        'tsCollapse
        '
        Me.tsCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsCollapse.Image = CType(resources.GetObject("tsCollapse.Image"), System.Drawing.Image)
        Me.tsCollapse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsCollapse.Name = "tsCollapse"
        Me.tsCollapse.Size = New System.Drawing.Size(23, 27)
        Me.tsCollapse.Text = "Collapse All"
        '
        'tsSep1
        '
        Me.tsSep1.Name = "tsSep1"
        Me.tsSep1.Size = New System.Drawing.Size(6, 30)
        '
        'tsRefresh
        '
        Me.tsRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsRefresh.Image = CType(resources.GetObject("tsRefresh.Image"), System.Drawing.Image)
        Me.tsRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsRefresh.Name = "tsRefresh"
        Me.tsRefresh.Size = New System.Drawing.Size(23, 27)
        Me.tsRefresh.Text = "Refresh"
        '
        'tsVerifyPaths
        '
        Me.tsVerifyPaths.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsVerifyPaths.Image = CType(resources.GetObject("tsVerifyPaths.Image"), System.Drawing.Image)
        Me.tsVerifyPaths.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsVerifyPaths.Name = "tsVerifyPaths"
        Me.tsVerifyPaths.Size = New System.Drawing.Size(23, 27)
        Me.tsVerifyPaths.Text = "Verify File References"
        Me.tsVerifyPaths.Visible = False
        '
        'tvwFiles
        '
        Me.tvwFiles.BackColor = System.Drawing.SystemColors.Window
        Me.tvwFiles.Columns.Add(Me.tcName)
        Me.tvwFiles.DefaultToolTipProvider = Nothing
        Me.tvwFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwFiles.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwFiles.FullRowSelect = True
        Me.tvwFiles.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwFiles.Location = New System.Drawing.Point(3, 33)
        Me.tvwFiles.Model = Nothing
        Me.tvwFiles.Name = "tvwFiles"
        Me.tvwFiles.NodeControls.Add(Me.nIcon)
        Me.tvwFiles.NodeControls.Add(Me.nName)
        Me.tvwFiles.NodeControls.Add(Me.nMod)
        Me.tvwFiles.SelectedNode = Nothing
        Me.tvwFiles.Size = New System.Drawing.Size(228, 310)
        Me.tvwFiles.TabIndex = 1
        Me.tvwFiles.UseColumns = True
        '
        'tcName
        '
        Me.tcName.Header = "Filename"
        Me.tcName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcName.TooltipText = Nothing
        Me.tcName.Width = 250
        '
        'nIcon
        '
        Me.nIcon.DataPropertyName = "Image"
        Me.nIcon.LeftMargin = 1
        Me.nIcon.ParentColumn = Me.tcName
        '
        'nName
        '
        Me.nName.DataPropertyName = "Text"
        Me.nName.EditEnabled = False
        Me.nName.IncrementalSearchEnabled = True
        Me.nName.LeftMargin = 3
        Me.nName.ParentColumn = Me.tcName
        Me.nName.Trimming = System.Drawing.StringTrimming.EllipsisPath
        '
        'nMod
        '
        Me.nMod.DataPropertyName = "Modified"
        Me.nMod.EditEnabled = False
        Me.nMod.IncrementalSearchEnabled = True
        Me.nMod.LeftMargin = 3
        Me.nMod.ParentColumn = Nothing
        Me.nMod.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'PnlDefault1
        '
        Me.PnlDefault1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlDefault1.Location = New System.Drawing.Point(0, 0)
        Me.PnlDefault1.Name = "PnlDefault1"
        Me.PnlDefault1.Size = New System.Drawing.Size(764, 686)
        Me.PnlDefault1.TabIndex = 0
        '
        'imgList
        '
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList.Images.SetKeyName(0, "folder")
        Me.imgList.Images.SetKeyName(1, "t3d")
        Me.imgList.Images.SetKeyName(2, "tbd")
        Me.imgList.Images.SetKeyName(3, "tsd")
        Me.imgList.Images.SetKeyName(4, "tpd")
        Me.imgList.Images.SetKeyName(5, "report")
        Me.imgList.Images.SetKeyName(6, "tplp")
        Me.imgList.Images.SetKeyName(7, "reports")
        Me.imgList.Images.SetKeyName(8, "pdf")
        Me.imgList.Images.SetKeyName(9, "txt")
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyRunToolStripMenuItem, Me.ToolStripMenuItem3, Me.ClearRunsToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ExportAllToPdfToolStripMenuItem, Me.ExportAllToExcelToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(167, 120)
        '
        'CopyRunToolStripMenuItem
        '
        Me.CopyRunToolStripMenuItem.Name = "CopyRunToolStripMenuItem"
        Me.CopyRunToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.CopyRunToolStripMenuItem.Text = "Copy Run"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(163, 6)
        '
        'ClearRunsToolStripMenuItem
        '
        Me.ClearRunsToolStripMenuItem.Name = "ClearRunsToolStripMenuItem"
        Me.ClearRunsToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.ClearRunsToolStripMenuItem.Text = "Clear Run(s)"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ExportAllToPdfToolStripMenuItem
        '
        Me.ExportAllToPdfToolStripMenuItem.Name = "ExportAllToPdfToolStripMenuItem"
        Me.ExportAllToPdfToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.ExportAllToPdfToolStripMenuItem.Text = "Export all to pdf..."
        '
        'ExportAllToExcelToolStripMenuItem
        '
        Me.ExportAllToExcelToolStripMenuItem.Name = "ExportAllToExcelToolStripMenuItem"
        Me.ExportAllToExcelToolStripMenuItem.Size = New System.Drawing.Size(166, 22)
        Me.ExportAllToExcelToolStripMenuItem.Text = "Export all to xls..."
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 710)
        Me.Controls.Add(Me.spltMain)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(964, 702)
        Me.Name = "frmMain"
        Me.Text = "Part L Building Regulation Studio 2010"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.spltMain.Panel1.ResumeLayout(False)
        Me.spltMain.Panel2.ResumeLayout(False)
        Me.spltMain.ResumeLayout(False)
        Me.spltLeft.Panel1.ResumeLayout(False)
        Me.spltLeft.Panel2.ResumeLayout(False)
        Me.spltLeft.ResumeLayout(False)
        Me.grpPage.ResumeLayout(False)
        Me.grpFiles.ResumeLayout(False)
        Me.tlpLeftLower.ResumeLayout(False)
        Me.tlpLeftLower.PerformLayout()
        Me.tsFiles.ResumeLayout(False)
        Me.tsFiles.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub

	Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
	Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
	Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents spltMain As System.Windows.Forms.SplitContainer
    Friend WithEvents spltLeft As System.Windows.Forms.SplitContainer
    Friend WithEvents lstPages As System.Windows.Forms.ListView
    Friend WithEvents colPage As System.Windows.Forms.ColumnHeader
    Friend WithEvents tlpLeftLower As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpPage As System.Windows.Forms.GroupBox
    Friend WithEvents grpFiles As System.Windows.Forms.GroupBox
    Friend WithEvents tsFiles As System.Windows.Forms.ToolStrip
    Friend WithEvents tvwFiles As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tsExpand As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsCollapse As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsVerifyPaths As System.Windows.Forms.ToolStripButton
    Friend WithEvents nMod As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearRunsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PnlDefault1 As pnlDefault
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DocumentationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenerateInputSummaryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenerateSystemAndPlantSummaryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DevSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllowMultipleInstancesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SkipFlowSizingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyRunToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditUndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditRedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportAllToPdfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportAllToExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecolourSourceT3dToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Criterion3CheckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoneAndSystemAssignmentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
