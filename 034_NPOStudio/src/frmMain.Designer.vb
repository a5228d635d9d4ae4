Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.msMain = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyFreshAirRatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateAllLuaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DocumentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetProjectDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateBaselineBuildingWizardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdjustBaselineLightingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BatchSimulateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LaunchTasSystemsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UseForBaselineSystemsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BatchSimulateSystemsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateDocumentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tscMain = New System.Windows.Forms.ToolStripContainer()
        Me.tlpContent = New System.Windows.Forms.TableLayoutPanel()
        Me.tvaProject = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcProject = New EDSL.Controls.Tree.TreeColumn()
        Me.nodIcon = New EDSL.Controls.Tree.NodeControls.NodeStateIcon()
        Me.nodProject = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.grpMessages = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtMessages = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsNew = New System.Windows.Forms.ToolStripButton()
        Me.tsOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsAdd = New System.Windows.Forms.ToolStripButton()
        Me.tsDelete = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsTas3d = New System.Windows.Forms.ToolStripButton()
        Me.tsTbd = New System.Windows.Forms.ToolStripButton()
        Me.tsTsd = New System.Windows.Forms.ToolStripButton()
        Me.tsTcr = New System.Windows.Forms.ToolStripButton()
        Me.tsTcd = New System.Windows.Forms.ToolStripButton()
        Me.tsTic = New System.Windows.Forms.ToolStripButton()
        Me.tsGaldavia = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsDetes = New System.Windows.Forms.ToolStripButton()
        Me.tsBLBuild = New System.Windows.Forms.ToolStripButton()
        Me.tsLight = New System.Windows.Forms.ToolStripButton()
        Me.tsTBDSim = New System.Windows.Forms.ToolStripButton()
        Me.tsSys = New System.Windows.Forms.ToolStripButton()
        Me.tsBLSys = New System.Windows.Forms.ToolStripButton()
        Me.tsTPDSim = New System.Windows.Forms.ToolStripButton()
        Me.tsDoc = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsLEEDSpreadsheet = New System.Windows.Forms.ToolStripButton()
        Me.spltMain = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.NodeIcon1 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.NodeTextBox2 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.TreeColumn1 = New EDSL.Controls.Tree.TreeColumn()
        Me.msMain.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.tscMain.ContentPanel.SuspendLayout()
        Me.tscMain.TopToolStripPanel.SuspendLayout()
        Me.tscMain.SuspendLayout()
        Me.tlpContent.SuspendLayout()
        Me.grpMessages.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.tsMain.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.spltMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.spltMain.Panel1.SuspendLayout()
        Me.spltMain.Panel2.SuspendLayout()
        Me.spltMain.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'msMain
        '
        Me.msMain.Dock = System.Windows.Forms.DockStyle.None
        Me.msMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.msMain.Location = New System.Drawing.Point(0, 0)
        Me.msMain.Name = "msMain"
        Me.msMain.Size = New System.Drawing.Size(337, 24)
        Me.msMain.TabIndex = 1
        Me.msMain.Text = "MenuStrip1"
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
        Me.SaveToolStripMenuItem.Text = "&Save"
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
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyFreshAirRatesToolStripMenuItem, Me.UpdateAllLuaToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'CopyFreshAirRatesToolStripMenuItem
        '
        Me.CopyFreshAirRatesToolStripMenuItem.Name = "CopyFreshAirRatesToolStripMenuItem"
        Me.CopyFreshAirRatesToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.CopyFreshAirRatesToolStripMenuItem.Text = "Copy Fresh Air Rates"
        '
        'UpdateAllLuaToolStripMenuItem
        '
        Me.UpdateAllLuaToolStripMenuItem.Name = "UpdateAllLuaToolStripMenuItem"
        Me.UpdateAllLuaToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.UpdateAllLuaToolStripMenuItem.Text = "Update TPD Baseline Efficiencies"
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
        Me.DocumentationToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.DocumentationToolStripMenuItem.Text = "Documentation"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Image = CType(resources.GetObject("AboutToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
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
        Me.imgList.Images.SetKeyName(6, "npop")
        Me.imgList.Images.SetKeyName(7, "reports")
        Me.imgList.Images.SetKeyName(8, "pdf")
        Me.imgList.Images.SetKeyName(9, "txt")
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.ToolStripMenuItem3, Me.OpenFileToolStripMenuItem, Me.ToolStripSeparator5, Me.SetProjectDetailsToolStripMenuItem, Me.CreateBaselineBuildingWizardToolStripMenuItem, Me.AdjustBaselineLightingToolStripMenuItem, Me.BatchSimulateToolStripMenuItem, Me.LaunchTasSystemsToolStripMenuItem, Me.UseForBaselineSystemsToolStripMenuItem, Me.BatchSimulateSystemsToolStripMenuItem, Me.GenerateDocumentationToolStripMenuItem, Me.ToolStripMenuItem4, Me.RemoveToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(217, 236)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Image = CType(resources.GetObject("AddToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.AddToolStripMenuItem.Text = "Add..."
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(213, 6)
        '
        'OpenFileToolStripMenuItem
        '
        Me.OpenFileToolStripMenuItem.Image = CType(resources.GetObject("OpenFileToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OpenFileToolStripMenuItem.Name = "OpenFileToolStripMenuItem"
        Me.OpenFileToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.OpenFileToolStripMenuItem.Text = "Open File..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'SetProjectDetailsToolStripMenuItem
        '
        Me.SetProjectDetailsToolStripMenuItem.Image = CType(resources.GetObject("SetProjectDetailsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SetProjectDetailsToolStripMenuItem.Name = "SetProjectDetailsToolStripMenuItem"
        Me.SetProjectDetailsToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.SetProjectDetailsToolStripMenuItem.Text = "Set Project Details..."
        '
        'CreateBaselineBuildingWizardToolStripMenuItem
        '
        Me.CreateBaselineBuildingWizardToolStripMenuItem.Image = CType(resources.GetObject("CreateBaselineBuildingWizardToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CreateBaselineBuildingWizardToolStripMenuItem.Name = "CreateBaselineBuildingWizardToolStripMenuItem"
        Me.CreateBaselineBuildingWizardToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.CreateBaselineBuildingWizardToolStripMenuItem.Text = "Create Baseline Buildings..."
        '
        'AdjustBaselineLightingToolStripMenuItem
        '
        Me.AdjustBaselineLightingToolStripMenuItem.Image = CType(resources.GetObject("AdjustBaselineLightingToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AdjustBaselineLightingToolStripMenuItem.Name = "AdjustBaselineLightingToolStripMenuItem"
        Me.AdjustBaselineLightingToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.AdjustBaselineLightingToolStripMenuItem.Text = "Adjust Baseline Lighting..."
        '
        'BatchSimulateToolStripMenuItem
        '
        Me.BatchSimulateToolStripMenuItem.Image = CType(resources.GetObject("BatchSimulateToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BatchSimulateToolStripMenuItem.Name = "BatchSimulateToolStripMenuItem"
        Me.BatchSimulateToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.BatchSimulateToolStripMenuItem.Text = "Batch Simulate Buildings..."
        '
        'LaunchTasSystemsToolStripMenuItem
        '
        Me.LaunchTasSystemsToolStripMenuItem.Image = CType(resources.GetObject("LaunchTasSystemsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LaunchTasSystemsToolStripMenuItem.Name = "LaunchTasSystemsToolStripMenuItem"
        Me.LaunchTasSystemsToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.LaunchTasSystemsToolStripMenuItem.Text = "Launch Tas Systems"
        '
        'UseForBaselineSystemsToolStripMenuItem
        '
        Me.UseForBaselineSystemsToolStripMenuItem.Image = CType(resources.GetObject("UseForBaselineSystemsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.UseForBaselineSystemsToolStripMenuItem.Name = "UseForBaselineSystemsToolStripMenuItem"
        Me.UseForBaselineSystemsToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.UseForBaselineSystemsToolStripMenuItem.Text = "Use for Baseline Systems..."
        '
        'BatchSimulateSystemsToolStripMenuItem
        '
        Me.BatchSimulateSystemsToolStripMenuItem.Image = CType(resources.GetObject("BatchSimulateSystemsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BatchSimulateSystemsToolStripMenuItem.Name = "BatchSimulateSystemsToolStripMenuItem"
        Me.BatchSimulateSystemsToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.BatchSimulateSystemsToolStripMenuItem.Text = "Batch Simulate Systems..."
        '
        'GenerateDocumentationToolStripMenuItem
        '
        Me.GenerateDocumentationToolStripMenuItem.Image = CType(resources.GetObject("GenerateDocumentationToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GenerateDocumentationToolStripMenuItem.Name = "GenerateDocumentationToolStripMenuItem"
        Me.GenerateDocumentationToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.GenerateDocumentationToolStripMenuItem.Text = "Generate Documentation..."
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(213, 6)
        '
        'RemoveToolStripMenuItem
        '
        Me.RemoveToolStripMenuItem.Image = CType(resources.GetObject("RemoveToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem"
        Me.RemoveToolStripMenuItem.Size = New System.Drawing.Size(216, 22)
        Me.RemoveToolStripMenuItem.Text = "Remove"
        '
        'tscMain
        '
        '
        'tscMain.ContentPanel
        '
        Me.tscMain.ContentPanel.Controls.Add(Me.tlpContent)
        Me.tscMain.ContentPanel.Size = New System.Drawing.Size(337, 545)
        Me.tscMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tscMain.Location = New System.Drawing.Point(0, 0)
        Me.tscMain.Name = "tscMain"
        Me.tscMain.Size = New System.Drawing.Size(337, 619)
        Me.tscMain.TabIndex = 3
        Me.tscMain.Text = "ToolStripContainer1"
        '
        'tscMain.TopToolStripPanel
        '
        Me.tscMain.TopToolStripPanel.Controls.Add(Me.msMain)
        Me.tscMain.TopToolStripPanel.Controls.Add(Me.tsMain)
        Me.tscMain.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        ' Mono sizes an auto-sized panel as one flow line of its strips, which hides all rows but one.
        Me.tscMain.TopToolStripPanel.AutoSize = False
        '
        'tlpContent
        '
        Me.tlpContent.ColumnCount = 1
        Me.tlpContent.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpContent.Controls.Add(Me.tvaProject, 0, 0)
        Me.tlpContent.Controls.Add(Me.grpMessages, 0, 1)
        Me.tlpContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpContent.Location = New System.Drawing.Point(0, 0)
        Me.tlpContent.Name = "tlpContent"
        Me.tlpContent.RowCount = 2
        Me.tlpContent.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpContent.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpContent.Size = New System.Drawing.Size(337, 545)
        Me.tlpContent.TabIndex = 3
        '
        'tvaProject
        '
        Me.tvaProject.BackColor = System.Drawing.SystemColors.Window
        Me.tvaProject.Columns.Add(Me.tcProject)
        Me.tvaProject.DefaultToolTipProvider = Nothing
        Me.tvaProject.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaProject.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaProject.FullRowSelect = True
        Me.tvaProject.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaProject.Location = New System.Drawing.Point(3, 3)
        Me.tvaProject.Model = Nothing
        Me.tvaProject.Name = "tvaProject"
        Me.tvaProject.NodeControls.Add(Me.nodIcon)
        Me.tvaProject.NodeControls.Add(Me.nodProject)
        Me.tvaProject.SelectedNode = Nothing
        Me.tvaProject.Size = New System.Drawing.Size(331, 439)
        Me.tvaProject.TabIndex = 2
        Me.tvaProject.Text = "TreeViewAdv1"
        Me.tvaProject.UseColumns = True
        '
        'tcProject
        '
        Me.tcProject.Header = "90.1 Project"
        Me.tcProject.Sortable = True
        Me.tcProject.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcProject.TooltipText = Nothing
        Me.tcProject.Width = 500
        '
        'nodIcon
        '
        Me.nodIcon.DataPropertyName = "Image"
        Me.nodIcon.LeftMargin = 1
        Me.nodIcon.ParentColumn = Me.tcProject
        '
        'nodProject
        '
        Me.nodProject.DataPropertyName = "Text"
        Me.nodProject.EditEnabled = False
        Me.nodProject.IncrementalSearchEnabled = True
        Me.nodProject.LeftMargin = 3
        Me.nodProject.ParentColumn = Me.tcProject
        Me.nodProject.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'grpMessages
        '
        Me.grpMessages.Controls.Add(Me.TableLayoutPanel3)
        Me.grpMessages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpMessages.Location = New System.Drawing.Point(3, 448)
        Me.grpMessages.Name = "grpMessages"
        Me.grpMessages.Size = New System.Drawing.Size(331, 94)
        Me.grpMessages.TabIndex = 3
        Me.grpMessages.TabStop = False
        Me.grpMessages.Text = "Messages"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.txtMessages, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Button3, 2, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(325, 75)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'txtMessages
        '
        Me.txtMessages.BackColor = System.Drawing.SystemColors.Control
        Me.txtMessages.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMessages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMessages.Location = New System.Drawing.Point(13, 3)
        Me.txtMessages.Multiline = True
        Me.txtMessages.Name = "txtMessages"
        Me.txtMessages.ReadOnly = True
        Me.txtMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMessages.Size = New System.Drawing.Size(279, 69)
        Me.txtMessages.TabIndex = 0
        '
        'Button3
        '
        Me.Button3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(298, 49)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(24, 23)
        Me.Button3.TabIndex = 1
        Me.Button3.UseVisualStyleBackColor = True
        '
        'tsMain
        '
        Me.tsMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tsMain.Dock = System.Windows.Forms.DockStyle.None
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsNew, Me.tsOpen, Me.tsSave, Me.ToolStripSeparator1, Me.tsAdd, Me.tsDelete, Me.ToolStripSeparator2, Me.tsTas3d, Me.tsTbd, Me.tsTsd, Me.tsTcr, Me.tsTcd, Me.tsTic, Me.tsGaldavia})
        Me.tsMain.Location = New System.Drawing.Point(3, 24)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(300, 25)
        Me.tsMain.TabIndex = 0
        '
        'tsNew
        '
        Me.tsNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsNew.Image = CType(resources.GetObject("tsNew.Image"), System.Drawing.Image)
        Me.tsNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsNew.Name = "tsNew"
        Me.tsNew.Size = New System.Drawing.Size(23, 22)
        Me.tsNew.Text = "New..."
        '
        'tsOpen
        '
        Me.tsOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsOpen.Image = CType(resources.GetObject("tsOpen.Image"), System.Drawing.Image)
        Me.tsOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsOpen.Name = "tsOpen"
        Me.tsOpen.Size = New System.Drawing.Size(23, 22)
        Me.tsOpen.Text = "Open..."
        '
        'tsSave
        '
        Me.tsSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsSave.Image = CType(resources.GetObject("tsSave.Image"), System.Drawing.Image)
        Me.tsSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsSave.Name = "tsSave"
        Me.tsSave.Size = New System.Drawing.Size(23, 22)
        Me.tsSave.Text = "Save"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsAdd
        '
        Me.tsAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsAdd.Image = CType(resources.GetObject("tsAdd.Image"), System.Drawing.Image)
        Me.tsAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsAdd.Name = "tsAdd"
        Me.tsAdd.Size = New System.Drawing.Size(23, 22)
        Me.tsAdd.Text = "Add Files..."
        '
        'tsDelete
        '
        Me.tsDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsDelete.Image = CType(resources.GetObject("tsDelete.Image"), System.Drawing.Image)
        Me.tsDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsDelete.Name = "tsDelete"
        Me.tsDelete.Size = New System.Drawing.Size(23, 22)
        Me.tsDelete.Text = "Remove Files..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsTas3d
        '
        Me.tsTas3d.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsTas3d.Image = CType(resources.GetObject("tsTas3d.Image"), System.Drawing.Image)
        Me.tsTas3d.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsTas3d.Name = "tsTas3d"
        Me.tsTas3d.Size = New System.Drawing.Size(23, 22)
        Me.tsTas3d.Text = "Launch Tas 3D Modeller"
        '
        'tsTbd
        '
        Me.tsTbd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsTbd.Image = CType(resources.GetObject("tsTbd.Image"), System.Drawing.Image)
        Me.tsTbd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsTbd.Name = "tsTbd"
        Me.tsTbd.Size = New System.Drawing.Size(23, 22)
        Me.tsTbd.Text = "Launch Tas Building Simulator"
        '
        'tsTsd
        '
        Me.tsTsd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsTsd.Image = CType(resources.GetObject("tsTsd.Image"), System.Drawing.Image)
        Me.tsTsd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsTsd.Name = "tsTsd"
        Me.tsTsd.Size = New System.Drawing.Size(23, 22)
        Me.tsTsd.Text = "Launch Tas Results Viewer"
        '
        'tsTcr
        '
        Me.tsTcr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsTcr.Image = CType(resources.GetObject("tsTcr.Image"), System.Drawing.Image)
        Me.tsTcr.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsTcr.Name = "tsTcr"
        Me.tsTcr.Size = New System.Drawing.Size(23, 22)
        Me.tsTcr.Text = "Launch Tas Calendar Database"
        '
        'tsTcd
        '
        Me.tsTcd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsTcd.Image = CType(resources.GetObject("tsTcd.Image"), System.Drawing.Image)
        Me.tsTcd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsTcd.Name = "tsTcd"
        Me.tsTcd.Size = New System.Drawing.Size(23, 22)
        Me.tsTcd.Text = "Launch Tas Construction Database"
        '
        'tsTic
        '
        Me.tsTic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsTic.Image = CType(resources.GetObject("tsTic.Image"), System.Drawing.Image)
        Me.tsTic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsTic.Name = "tsTic"
        Me.tsTic.Size = New System.Drawing.Size(23, 22)
        Me.tsTic.Text = "Launch Tas Internal Condition Database"
        '
        'tsGaldavia
        '
        Me.tsGaldavia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsGaldavia.Image = CType(resources.GetObject("tsGaldavia.Image"), System.Drawing.Image)
        Me.tsGaldavia.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsGaldavia.Name = "tsGaldavia"
        Me.tsGaldavia.Size = New System.Drawing.Size(23, 22)
        Me.tsGaldavia.Text = "Launch Tas Weather Database"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator3, Me.tsDetes, Me.tsBLBuild, Me.tsLight, Me.tsTBDSim, Me.tsSys, Me.tsBLSys, Me.tsTPDSim, Me.tsDoc, Me.ToolStripSeparator4, Me.tsLEEDSpreadsheet})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 49)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(279, 25)
        Me.ToolStrip1.TabIndex = 2
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "Expand All"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "Collapse All"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsDetes
        '
        Me.tsDetes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsDetes.Image = CType(resources.GetObject("tsDetes.Image"), System.Drawing.Image)
        Me.tsDetes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsDetes.Name = "tsDetes"
        Me.tsDetes.Size = New System.Drawing.Size(23, 22)
        Me.tsDetes.Text = "Set Project Details..."
        '
        'tsBLBuild
        '
        Me.tsBLBuild.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBLBuild.Image = CType(resources.GetObject("tsBLBuild.Image"), System.Drawing.Image)
        Me.tsBLBuild.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBLBuild.Name = "tsBLBuild"
        Me.tsBLBuild.Size = New System.Drawing.Size(23, 22)
        Me.tsBLBuild.Text = "Create Baseline Buildings..."
        '
        'tsLight
        '
        Me.tsLight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsLight.Image = CType(resources.GetObject("tsLight.Image"), System.Drawing.Image)
        Me.tsLight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsLight.Name = "tsLight"
        Me.tsLight.Size = New System.Drawing.Size(23, 22)
        Me.tsLight.Text = "Adjust Baseline Lighting..."
        '
        'tsTBDSim
        '
        Me.tsTBDSim.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsTBDSim.Image = CType(resources.GetObject("tsTBDSim.Image"), System.Drawing.Image)
        Me.tsTBDSim.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsTBDSim.Name = "tsTBDSim"
        Me.tsTBDSim.Size = New System.Drawing.Size(23, 22)
        Me.tsTBDSim.Text = "Batch Simulate Buildings..."
        '
        'tsSys
        '
        Me.tsSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsSys.Image = CType(resources.GetObject("tsSys.Image"), System.Drawing.Image)
        Me.tsSys.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsSys.Name = "tsSys"
        Me.tsSys.Size = New System.Drawing.Size(23, 22)
        Me.tsSys.Text = "Launch Tas Systems"
        '
        'tsBLSys
        '
        Me.tsBLSys.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBLSys.Image = CType(resources.GetObject("tsBLSys.Image"), System.Drawing.Image)
        Me.tsBLSys.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBLSys.Name = "tsBLSys"
        Me.tsBLSys.Size = New System.Drawing.Size(23, 22)
        Me.tsBLSys.Text = "Use for Baseline Systems"
        '
        'tsTPDSim
        '
        Me.tsTPDSim.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsTPDSim.Image = CType(resources.GetObject("tsTPDSim.Image"), System.Drawing.Image)
        Me.tsTPDSim.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsTPDSim.Name = "tsTPDSim"
        Me.tsTPDSim.Size = New System.Drawing.Size(23, 22)
        Me.tsTPDSim.Text = "Batch Simulate Systems..."
        '
        'tsDoc
        '
        Me.tsDoc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsDoc.Image = CType(resources.GetObject("tsDoc.Image"), System.Drawing.Image)
        Me.tsDoc.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsDoc.Name = "tsDoc"
        Me.tsDoc.Size = New System.Drawing.Size(23, 22)
        Me.tsDoc.Text = "Generate Documentation..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 27)
        '
        'tsLEEDSpreadsheet
        '
        Me.tsLEEDSpreadsheet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsLEEDSpreadsheet.Image = CType(resources.GetObject("tsLEEDSpreadsheet.Image"), System.Drawing.Image)
        Me.tsLEEDSpreadsheet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsLEEDSpreadsheet.Name = "tsLEEDSpreadsheet"
        Me.tsLEEDSpreadsheet.Size = New System.Drawing.Size(23, 22)
        Me.tsLEEDSpreadsheet.Text = "Launch LEED Spreadsheet Tool..."
        '
        'spltMain
        '
        Me.spltMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spltMain.Location = New System.Drawing.Point(0, 0)
        Me.spltMain.Name = "spltMain"
        '
        'spltMain.Panel1
        '
        Me.spltMain.Panel1.Controls.Add(Me.TableLayoutPanel1)
        '
        'spltMain.Panel2
        '
        Me.spltMain.Panel2.Controls.Add(Me.tscMain)
        Me.spltMain.Size = New System.Drawing.Size(729, 619)
        Me.spltMain.SplitterDistance = 388
        Me.spltMain.TabIndex = 4
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Button2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 160.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 160.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(388, 619)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(65, 162)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(257, 116)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "New Project..."
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(65, 322)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(257, 116)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Open Project..."
        Me.Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button2.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox1, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(382, 134)
        Me.TableLayoutPanel2.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(164, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(163, 26)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Tas 90.1 Studio"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(46, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(112, 109)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'NodeIcon1
        '
        Me.NodeIcon1.LeftMargin = 1
        Me.NodeIcon1.ParentColumn = Nothing
        '
        'NodeTextBox2
        '
        Me.NodeTextBox2.IncrementalSearchEnabled = True
        Me.NodeTextBox2.LeftMargin = 3
        Me.NodeTextBox2.ParentColumn = Nothing
        '
        'TreeColumn1
        '
        Me.TreeColumn1.Header = ""
        Me.TreeColumn1.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn1.TooltipText = Nothing
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(729, 619)
        Me.Controls.Add(Me.spltMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.msMain
        Me.Name = "frmMain"
        Me.Text = "Tas 90.1 Studio"
        Me.msMain.ResumeLayout(False)
        Me.msMain.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.tscMain.ContentPanel.ResumeLayout(False)
        Me.tscMain.TopToolStripPanel.ResumeLayout(False)
        Me.tscMain.TopToolStripPanel.PerformLayout()
        Me.tscMain.ResumeLayout(False)
        Me.tscMain.PerformLayout()
        Me.tlpContent.ResumeLayout(False)
        Me.grpMessages.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.spltMain.Panel1.ResumeLayout(False)
        Me.spltMain.Panel2.ResumeLayout(False)
        CType(Me.spltMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.spltMain.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
