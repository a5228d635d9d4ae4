Partial Class pnlGeneration
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlGeneration))
        Me.tlpGeneration = New System.Windows.Forms.TableLayoutPanel()
        Me.btnAbort = New System.Windows.Forms.Button()
        Me.btnGenerate = New System.Windows.Forms.Button()
        Me.cmbCores = New System.Windows.Forms.ComboBox()
        Me.lblTasks = New System.Windows.Forms.Label()
        Me.btnCollapse = New System.Windows.Forms.Button()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.grpRun = New System.Windows.Forms.GroupBox()
        Me.tlpRun = New System.Windows.Forms.TableLayoutPanel()
        Me.radNew = New System.Windows.Forms.RadioButton()
        Me.radOverwrite = New System.Windows.Forms.RadioButton()
        Me.txtNewRun = New System.Windows.Forms.TextBox()
        Me.cmbExistingRun = New System.Windows.Forms.ComboBox()
        Me.grpGen = New System.Windows.Forms.GroupBox()
        Me.tlpGenOpt = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblDone = New System.Windows.Forms.Label()
        Me.lblInvalidated = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.lblNA = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblIgnore = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lblPerform = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.pnlGen = New System.Windows.Forms.Panel()
        Me.tlpGen = New System.Windows.Forms.TableLayoutPanel()
        Me.lblRef = New System.Windows.Forms.Label()
        Me.lblNot = New System.Windows.Forms.Label()
        Me.lblAct = New System.Windows.Forms.Label()
        Me.lblBuilding = New System.Windows.Forms.Label()
        Me.lblGenTBD = New System.Windows.Forms.Label()
        Me.lblSimTBD = New System.Windows.Forms.Label()
        Me.chkActGenTbd = New System.Windows.Forms.CheckBox()
        Me.imgs = New System.Windows.Forms.ImageList(Me.components)
        Me.chkActSimTbd = New System.Windows.Forms.CheckBox()
        Me.chkNotGenTbd = New System.Windows.Forms.CheckBox()
        Me.chkNotSimTbd = New System.Windows.Forms.CheckBox()
        Me.chkRefSimTbd = New System.Windows.Forms.CheckBox()
        Me.chkRefGenTbd = New System.Windows.Forms.CheckBox()
        Me.lblGenDoc = New System.Windows.Forms.Label()
        Me.chkActGenDoc = New System.Windows.Forms.CheckBox()
        Me.chkNotGenDoc = New System.Windows.Forms.CheckBox()
        Me.chkRefGenDoc = New System.Windows.Forms.CheckBox()
        Me.lblSimTPD = New System.Windows.Forms.Label()
        Me.chkActSimSys = New System.Windows.Forms.CheckBox()
        Me.chkNotSimSys = New System.Windows.Forms.CheckBox()
        Me.chkRefSimSys = New System.Windows.Forms.CheckBox()
        Me.lblGenTPD = New System.Windows.Forms.Label()
        Me.chkActGenSys = New System.Windows.Forms.CheckBox()
        Me.chkNotGenSys = New System.Windows.Forms.CheckBox()
        Me.chkRefGenSys = New System.Windows.Forms.CheckBox()
        Me.lblRetRes = New System.Windows.Forms.Label()
        Me.chkActRes = New System.Windows.Forms.CheckBox()
        Me.chkNotRes = New System.Windows.Forms.CheckBox()
        Me.chkRefRes = New System.Windows.Forms.CheckBox()
        Me.cmbSourceSets = New System.Windows.Forms.ComboBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tvwTasks = New EDSL.Controls.Tree.TreeViewAdv()
        Me.colTask = New EDSL.Controls.Tree.TreeColumn()
        Me.colState = New EDSL.Controls.Tree.TreeColumn()
        Me.colProg = New EDSL.Controls.Tree.TreeColumn()
        Me.nodIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodState = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodProg = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.NodeStateIcon1 = New EDSL.Controls.Tree.NodeControls.NodeStateIcon()
        Me.grpOutput = New System.Windows.Forms.GroupBox()
        Me.tvwOutput = New System.Windows.Forms.TreeView()
        Me.imgOutput = New System.Windows.Forms.ImageList(Me.components)
        Me.imgProgGreen = New System.Windows.Forms.ImageList(Me.components)
        Me.imgProgBlu = New System.Windows.Forms.ImageList(Me.components)
        Me.imgProgOrange = New System.Windows.Forms.ImageList(Me.components)
        Me.ttGen = New System.Windows.Forms.ToolTip(Me.components)
        Me.tlpGeneration.SuspendLayout()
        Me.grpRun.SuspendLayout()
        Me.tlpRun.SuspendLayout()
        Me.grpGen.SuspendLayout()
        Me.tlpGenOpt.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGen.SuspendLayout()
        Me.tlpGen.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.grpOutput.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpGeneration
        '
        Me.tlpGeneration.AutoSize = True
        Me.tlpGeneration.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpGeneration.ColumnCount = 6
        Me.tlpGeneration.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.tlpGeneration.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.tlpGeneration.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpGeneration.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tlpGeneration.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tlpGeneration.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tlpGeneration.Controls.Add(Me.btnAbort, 5, 4)
        Me.tlpGeneration.Controls.Add(Me.btnGenerate, 4, 4)
        Me.tlpGeneration.Controls.Add(Me.cmbCores, 3, 4)
        Me.tlpGeneration.Controls.Add(Me.lblTasks, 2, 4)
        Me.tlpGeneration.Controls.Add(Me.btnCollapse, 1, 4)
        Me.tlpGeneration.Controls.Add(Me.btnExpand, 0, 4)
        Me.tlpGeneration.Controls.Add(Me.grpRun, 0, 0)
        Me.tlpGeneration.Controls.Add(Me.grpGen, 0, 2)
        Me.tlpGeneration.Controls.Add(Me.SplitContainer1, 0, 3)
        Me.tlpGeneration.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpGeneration.Location = New System.Drawing.Point(0, 0)
        Me.tlpGeneration.Name = "tlpGeneration"
        Me.tlpGeneration.RowCount = 5
        Me.tlpGeneration.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tlpGeneration.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpGeneration.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 164.0!))
        Me.tlpGeneration.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpGeneration.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.tlpGeneration.Size = New System.Drawing.Size(799, 550)
        Me.tlpGeneration.TabIndex = 0
        '
        'btnAbort
        '
        Me.btnAbort.AutoSize = True
        Me.btnAbort.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnAbort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAbort.Enabled = False
        Me.btnAbort.Location = New System.Drawing.Point(722, 521)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(74, 26)
        Me.btnAbort.TabIndex = 8
        Me.btnAbort.Text = "Abort"
        Me.btnAbort.UseVisualStyleBackColor = True
        '
        'btnGenerate
        '
        Me.btnGenerate.AutoSize = True
        Me.btnGenerate.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnGenerate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnGenerate.Location = New System.Drawing.Point(642, 521)
        Me.btnGenerate.Name = "btnGenerate"
        Me.btnGenerate.Size = New System.Drawing.Size(74, 26)
        Me.btnGenerate.TabIndex = 3
        Me.btnGenerate.Text = "Go!"
        Me.btnGenerate.UseVisualStyleBackColor = True
        '
        'cmbCores
        '
        Me.cmbCores.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbCores.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCores.FormattingEnabled = True
        Me.cmbCores.Location = New System.Drawing.Point(562, 523)
        Me.cmbCores.Name = "cmbCores"
        Me.cmbCores.Size = New System.Drawing.Size(74, 21)
        Me.cmbCores.TabIndex = 4
        '
        'lblTasks
        '
        Me.lblTasks.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblTasks.AutoSize = True
        Me.lblTasks.Location = New System.Drawing.Point(431, 527)
        Me.lblTasks.Name = "lblTasks"
        Me.lblTasks.Size = New System.Drawing.Size(125, 13)
        Me.lblTasks.TabIndex = 5
        Me.lblTasks.Text = "Max. simultaneous tasks:"
        Me.lblTasks.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnCollapse
        '
        Me.btnCollapse.AutoSize = True
        Me.btnCollapse.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCollapse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCollapse.Image = CType(resources.GetObject("btnCollapse.Image"), System.Drawing.Image)
        Me.btnCollapse.Location = New System.Drawing.Point(38, 521)
        Me.btnCollapse.Name = "btnCollapse"
        Me.btnCollapse.Size = New System.Drawing.Size(29, 26)
        Me.btnCollapse.TabIndex = 7
        Me.btnCollapse.UseVisualStyleBackColor = True
        '
        'btnExpand
        '
        Me.btnExpand.AutoSize = True
        Me.btnExpand.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnExpand.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnExpand.Image = CType(resources.GetObject("btnExpand.Image"), System.Drawing.Image)
        Me.btnExpand.Location = New System.Drawing.Point(3, 521)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(29, 26)
        Me.btnExpand.TabIndex = 6
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'grpRun
        '
        Me.grpRun.AutoSize = True
        Me.grpRun.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpGeneration.SetColumnSpan(Me.grpRun, 6)
        Me.grpRun.Controls.Add(Me.tlpRun)
        Me.grpRun.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpRun.Location = New System.Drawing.Point(3, 3)
        Me.grpRun.Name = "grpRun"
        Me.grpRun.Size = New System.Drawing.Size(793, 74)
        Me.grpRun.TabIndex = 10
        Me.grpRun.TabStop = False
        Me.grpRun.Text = "Run Options"
        '
        'tlpRun
        '
        Me.tlpRun.AutoSize = True
        Me.tlpRun.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpRun.ColumnCount = 2
        Me.tlpRun.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 125.0!))
        Me.tlpRun.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpRun.Controls.Add(Me.radNew, 0, 0)
        Me.tlpRun.Controls.Add(Me.radOverwrite, 0, 1)
        Me.tlpRun.Controls.Add(Me.txtNewRun, 1, 0)
        Me.tlpRun.Controls.Add(Me.cmbExistingRun, 1, 1)
        Me.tlpRun.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpRun.Location = New System.Drawing.Point(3, 16)
        Me.tlpRun.Name = "tlpRun"
        Me.tlpRun.RowCount = 2
        Me.tlpRun.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpRun.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpRun.Size = New System.Drawing.Size(787, 55)
        Me.tlpRun.TabIndex = 0
        '
        'radNew
        '
        Me.radNew.AutoSize = True
        Me.radNew.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.radNew.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radNew.Location = New System.Drawing.Point(3, 3)
        Me.radNew.Name = "radNew"
        Me.radNew.Size = New System.Drawing.Size(119, 21)
        Me.radNew.TabIndex = 0
        Me.radNew.TabStop = True
        Me.radNew.Text = "Create New"
        Me.radNew.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.radNew.UseVisualStyleBackColor = True
        '
        'radOverwrite
        '
        Me.radOverwrite.AutoSize = True
        Me.radOverwrite.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.radOverwrite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radOverwrite.Location = New System.Drawing.Point(3, 30)
        Me.radOverwrite.Name = "radOverwrite"
        Me.radOverwrite.Size = New System.Drawing.Size(119, 22)
        Me.radOverwrite.TabIndex = 1
        Me.radOverwrite.TabStop = True
        Me.radOverwrite.Text = "Overwrite Existing"
        Me.radOverwrite.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.radOverwrite.UseVisualStyleBackColor = True
        '
        'txtNewRun
        '
        Me.txtNewRun.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNewRun.Location = New System.Drawing.Point(128, 3)
        Me.txtNewRun.Name = "txtNewRun"
        Me.txtNewRun.Size = New System.Drawing.Size(656, 20)
        Me.txtNewRun.TabIndex = 2
        '
        'cmbExistingRun
        '
        Me.cmbExistingRun.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbExistingRun.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbExistingRun.FormattingEnabled = True
        Me.cmbExistingRun.Location = New System.Drawing.Point(128, 30)
        Me.cmbExistingRun.Name = "cmbExistingRun"
        Me.cmbExistingRun.Size = New System.Drawing.Size(656, 21)
        Me.cmbExistingRun.TabIndex = 3
        '
        'grpGen
        '
        Me.grpGen.AutoSize = True
        Me.grpGen.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpGeneration.SetColumnSpan(Me.grpGen, 6)
        Me.grpGen.Controls.Add(Me.tlpGenOpt)
        Me.grpGen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpGen.Location = New System.Drawing.Point(3, 83)
        Me.grpGen.Name = "grpGen"
        Me.grpGen.Size = New System.Drawing.Size(793, 158)
        Me.grpGen.TabIndex = 9
        Me.grpGen.TabStop = False
        Me.grpGen.Text = "Generation Options"
        '
        'tlpGenOpt
        '
        Me.tlpGenOpt.ColumnCount = 2
        Me.tlpGenOpt.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpGenOpt.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpGenOpt.Controls.Add(Me.TableLayoutPanel2, 1, 0)
        Me.tlpGenOpt.Controls.Add(Me.pnlGen, 0, 1)
        Me.tlpGenOpt.Controls.Add(Me.cmbSourceSets, 0, 0)
        Me.tlpGenOpt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpGenOpt.Location = New System.Drawing.Point(3, 16)
        Me.tlpGenOpt.Name = "tlpGenOpt"
        Me.tlpGenOpt.RowCount = 2
        Me.tlpGenOpt.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpGenOpt.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpGenOpt.Size = New System.Drawing.Size(787, 139)
        Me.tlpGenOpt.TabIndex = 1
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.lblDone, 1, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.lblInvalidated, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox4, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.lblNA, 1, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox6, 0, 6)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 1, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.lblIgnore, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox2, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblPerform, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox3, 0, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox1, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox5, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(586, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 7
        Me.tlpGenOpt.SetRowSpan(Me.TableLayoutPanel2, 2)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(201, 139)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'lblDone
        '
        Me.lblDone.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblDone.AutoSize = True
        Me.lblDone.Location = New System.Drawing.Point(39, 83)
        Me.lblDone.Name = "lblDone"
        Me.lblDone.Size = New System.Drawing.Size(93, 13)
        Me.lblDone.TabIndex = 3
        Me.lblDone.Text = "Already Performed"
        Me.ttGen.SetToolTip(Me.lblDone, "Tasks with this state have been performed in the past" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and have their data stored " &
        "for the current run." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'lblInvalidated
        '
        Me.lblInvalidated.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblInvalidated.AutoSize = True
        Me.lblInvalidated.Location = New System.Drawing.Point(39, 63)
        Me.lblInvalidated.Name = "lblInvalidated"
        Me.lblInvalidated.Size = New System.Drawing.Size(59, 13)
        Me.lblInvalidated.TabIndex = 15
        Me.lblInvalidated.Text = "Invalidated"
        Me.ttGen.SetToolTip(Me.lblInvalidated, "Tasks with this state have been performed in the past," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "but their results will be made" &
        " invalid by preceding tasks" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "that have been selected to perform.")
        '
        'PictureBox4
        '
        Me.PictureBox4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(20, 62)
        Me.PictureBox4.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox4.TabIndex = 13
        Me.PictureBox4.TabStop = False
        Me.ttGen.SetToolTip(Me.PictureBox4, "Tasks with this state have been performed in the past," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "but their results will be made" &
        " invalid by preceding tasks" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "that have been selected to perform.")
        '
        'lblNA
        '
        Me.lblNA.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblNA.AutoSize = True
        Me.lblNA.Location = New System.Drawing.Point(39, 123)
        Me.lblNA.Name = "lblNA"
        Me.lblNA.Size = New System.Drawing.Size(76, 13)
        Me.lblNA.TabIndex = 17
        Me.lblNA.Text = "Not Applicable"
        Me.ttGen.SetToolTip(Me.lblNA, "Tasks in this state are not relevant to the currently" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "selected options and c" &
        "annot be performed.")
        '
        'PictureBox6
        '
        Me.PictureBox6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(20, 122)
        Me.PictureBox6.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox6.TabIndex = 16
        Me.PictureBox6.TabStop = False
        Me.ttGen.SetToolTip(Me.PictureBox6, "Tasks in this state are not relevant to the currently" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "selected options and c" &
        "annot be performed.")
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(39, 103)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 13)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "Partially Performed"
        Me.ttGen.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'lblIgnore
        '
        Me.lblIgnore.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblIgnore.AutoSize = True
        Me.lblIgnore.Location = New System.Drawing.Point(39, 43)
        Me.lblIgnore.Name = "lblIgnore"
        Me.lblIgnore.Size = New System.Drawing.Size(80, 13)
        Me.lblIgnore.TabIndex = 2
        Me.lblIgnore.Text = "Do Not Perform"
        Me.ttGen.SetToolTip(Me.lblIgnore, "Tasks with this state will not be performed and" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "have also not been performe" &
        "d in the past for this " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "run.")
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(20, 42)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox2.TabIndex = 11
        Me.PictureBox2.TabStop = False
        Me.ttGen.SetToolTip(Me.PictureBox2, "Tasks with this state will not be performed and" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "have also not been performe" &
        "d in the past for this " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "run.")
        '
        'lblPerform
        '
        Me.lblPerform.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPerform.AutoSize = True
        Me.lblPerform.Location = New System.Drawing.Point(39, 23)
        Me.lblPerform.Name = "lblPerform"
        Me.lblPerform.Size = New System.Drawing.Size(70, 13)
        Me.lblPerform.TabIndex = 1
        Me.lblPerform.Text = "Perform Task"
        Me.ttGen.SetToolTip(Me.lblPerform, "Tasks with this state appear in the task tree" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and will be performed when t" &
        "heir pre-requisites" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "have been filled.")
        '
        'PictureBox3
        '
        Me.PictureBox3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(20, 102)
        Me.PictureBox3.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox3.TabIndex = 12
        Me.PictureBox3.TabStop = False
        Me.ttGen.SetToolTip(Me.PictureBox3, resources.GetString("PictureBox3.ToolTip"))
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(20, 82)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        Me.ttGen.SetToolTip(Me.PictureBox1, "Tasks with this state have been performed in the past" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and have their data stored " &
        "for the current run." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'PictureBox5
        '
        Me.PictureBox5.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(20, 22)
        Me.PictureBox5.Margin = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox5.TabIndex = 21
        Me.PictureBox5.TabStop = False
        Me.ttGen.SetToolTip(Me.PictureBox5, "Tasks with this state appear in the task tree" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and will be performed when t" &
        "heir pre-requisites" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "have been filled." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        '
        'pnlGen
        '
        Me.pnlGen.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlGen.BackColor = System.Drawing.SystemColors.Window
        Me.pnlGen.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlGen.Controls.Add(Me.tlpGen)
        Me.pnlGen.Location = New System.Drawing.Point(3, 33)
        Me.pnlGen.Name = "pnlGen"
        Me.pnlGen.Size = New System.Drawing.Size(580, 99)
        Me.pnlGen.TabIndex = 0
        '
        'tlpGen
        '
        Me.tlpGen.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.tlpGen.ColumnCount = 9
        Me.tlpGen.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpGen.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.tlpGen.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 81.0!))
        Me.tlpGen.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 81.0!))
        Me.tlpGen.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 81.0!))
        Me.tlpGen.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 81.0!))
        Me.tlpGen.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 81.0!))
        Me.tlpGen.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 81.0!))
        Me.tlpGen.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpGen.Controls.Add(Me.lblRef, 1, 4)
        Me.tlpGen.Controls.Add(Me.lblNot, 1, 3)
        Me.tlpGen.Controls.Add(Me.lblAct, 1, 2)
        Me.tlpGen.Controls.Add(Me.lblBuilding, 1, 1)
        Me.tlpGen.Controls.Add(Me.lblGenTBD, 2, 1)
        Me.tlpGen.Controls.Add(Me.lblSimTBD, 3, 1)
        Me.tlpGen.Controls.Add(Me.chkActGenTbd, 2, 2)
        Me.tlpGen.Controls.Add(Me.chkActSimTbd, 3, 2)
        Me.tlpGen.Controls.Add(Me.chkNotGenTbd, 2, 3)
        Me.tlpGen.Controls.Add(Me.chkNotSimTbd, 3, 3)
        Me.tlpGen.Controls.Add(Me.chkRefSimTbd, 3, 4)
        Me.tlpGen.Controls.Add(Me.chkRefGenTbd, 2, 4)
        Me.tlpGen.Controls.Add(Me.lblGenDoc, 7, 1)
        Me.tlpGen.Controls.Add(Me.chkActGenDoc, 7, 2)
        Me.tlpGen.Controls.Add(Me.chkNotGenDoc, 7, 3)
        Me.tlpGen.Controls.Add(Me.chkRefGenDoc, 7, 4)
        Me.tlpGen.Controls.Add(Me.lblSimTPD, 6, 1)
        Me.tlpGen.Controls.Add(Me.chkActSimSys, 6, 2)
        Me.tlpGen.Controls.Add(Me.chkNotSimSys, 6, 3)
        Me.tlpGen.Controls.Add(Me.chkRefSimSys, 6, 4)
        Me.tlpGen.Controls.Add(Me.lblGenTPD, 5, 1)
        Me.tlpGen.Controls.Add(Me.chkActGenSys, 5, 2)
        Me.tlpGen.Controls.Add(Me.chkNotGenSys, 5, 3)
        Me.tlpGen.Controls.Add(Me.chkRefGenSys, 5, 4)
        Me.tlpGen.Controls.Add(Me.lblRetRes, 4, 1)
        Me.tlpGen.Controls.Add(Me.chkActRes, 4, 2)
        Me.tlpGen.Controls.Add(Me.chkNotRes, 4, 3)
        Me.tlpGen.Controls.Add(Me.chkRefRes, 4, 4)
        Me.tlpGen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpGen.Location = New System.Drawing.Point(0, 0)
        Me.tlpGen.Name = "tlpGen"
        Me.tlpGen.RowCount = 6
        Me.tlpGen.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpGen.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.tlpGen.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpGen.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpGen.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpGen.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpGen.Size = New System.Drawing.Size(576, 95)
        Me.tlpGen.TabIndex = 0
        '
        'lblRef
        '
        Me.lblRef.AutoSize = True
        Me.lblRef.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRef.Location = New System.Drawing.Point(0, 73)
        Me.lblRef.Margin = New System.Windows.Forms.Padding(0)
        Me.lblRef.Name = "lblRef"
        Me.lblRef.Size = New System.Drawing.Size(85, 20)
        Me.lblRef.TabIndex = 2
        Me.lblRef.Text = "Reference"
        Me.lblRef.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNot
        '
        Me.lblNot.AutoSize = True
        Me.lblNot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblNot.Location = New System.Drawing.Point(0, 52)
        Me.lblNot.Margin = New System.Windows.Forms.Padding(0)
        Me.lblNot.Name = "lblNot"
        Me.lblNot.Size = New System.Drawing.Size(85, 20)
        Me.lblNot.TabIndex = 1
        Me.lblNot.Text = "Notional"
        Me.lblNot.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAct
        '
        Me.lblAct.AutoSize = True
        Me.lblAct.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblAct.Location = New System.Drawing.Point(0, 31)
        Me.lblAct.Margin = New System.Windows.Forms.Padding(0)
        Me.lblAct.Name = "lblAct"
        Me.lblAct.Size = New System.Drawing.Size(85, 20)
        Me.lblAct.TabIndex = 0
        Me.lblAct.Text = "Actual"
        Me.lblAct.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBuilding
        '
        Me.lblBuilding.AutoSize = True
        Me.lblBuilding.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblBuilding.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBuilding.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBuilding.Location = New System.Drawing.Point(0, 2)
        Me.lblBuilding.Margin = New System.Windows.Forms.Padding(0)
        Me.lblBuilding.Name = "lblBuilding"
        Me.lblBuilding.Size = New System.Drawing.Size(85, 28)
        Me.lblBuilding.TabIndex = 8
        Me.lblBuilding.Text = "Building"
        Me.lblBuilding.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblGenTBD
        '
        Me.lblGenTBD.AutoSize = True
        Me.lblGenTBD.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblGenTBD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblGenTBD.Location = New System.Drawing.Point(86, 2)
        Me.lblGenTBD.Margin = New System.Windows.Forms.Padding(0)
        Me.lblGenTBD.Name = "lblGenTBD"
        Me.lblGenTBD.Size = New System.Drawing.Size(81, 28)
        Me.lblGenTBD.TabIndex = 3
        Me.lblGenTBD.Text = "Generate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Building"
        Me.lblGenTBD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSimTBD
        '
        Me.lblSimTBD.AutoSize = True
        Me.lblSimTBD.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSimTBD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSimTBD.Location = New System.Drawing.Point(168, 2)
        Me.lblSimTBD.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSimTBD.Name = "lblSimTBD"
        Me.lblSimTBD.Size = New System.Drawing.Size(81, 28)
        Me.lblSimTBD.TabIndex = 4
        Me.lblSimTBD.Text = "Simulate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Building"
        Me.lblSimTBD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkActGenTbd
        '
        Me.chkActGenTbd.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkActGenTbd.AutoSize = True
        Me.chkActGenTbd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkActGenTbd.FlatAppearance.BorderSize = 0
        Me.chkActGenTbd.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkActGenTbd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkActGenTbd.ImageKey = "dont"
        Me.chkActGenTbd.ImageList = Me.imgs
        Me.chkActGenTbd.Location = New System.Drawing.Point(86, 31)
        Me.chkActGenTbd.Margin = New System.Windows.Forms.Padding(0)
        Me.chkActGenTbd.Name = "chkActGenTbd"
        Me.chkActGenTbd.Size = New System.Drawing.Size(81, 20)
        Me.chkActGenTbd.TabIndex = 25
        Me.chkActGenTbd.UseVisualStyleBackColor = True
        '
        'imgs
        '
        Me.imgs.ImageStream = CType(resources.GetObject("imgs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgs.TransparentColor = System.Drawing.Color.Transparent
        Me.imgs.Images.SetKeyName(0, "folder")
        Me.imgs.Images.SetKeyName(1, "task")
        Me.imgs.Images.SetKeyName(2, "tick")
        Me.imgs.Images.SetKeyName(3, "cross")
        Me.imgs.Images.SetKeyName(4, "line")
        Me.imgs.Images.SetKeyName(5, "done")
        Me.imgs.Images.SetKeyName(6, "na")
        Me.imgs.Images.SetKeyName(7, "dont")
        Me.imgs.Images.SetKeyName(8, "inv")
        Me.imgs.Images.SetKeyName(9, "do")
        Me.imgs.Images.SetKeyName(10, "part")
        '
        'chkActSimTbd
        '
        Me.chkActSimTbd.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkActSimTbd.AutoSize = True
        Me.chkActSimTbd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkActSimTbd.FlatAppearance.BorderSize = 0
        Me.chkActSimTbd.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkActSimTbd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkActSimTbd.ImageKey = "dont"
        Me.chkActSimTbd.ImageList = Me.imgs
        Me.chkActSimTbd.Location = New System.Drawing.Point(168, 31)
        Me.chkActSimTbd.Margin = New System.Windows.Forms.Padding(0)
        Me.chkActSimTbd.Name = "chkActSimTbd"
        Me.chkActSimTbd.Size = New System.Drawing.Size(81, 20)
        Me.chkActSimTbd.TabIndex = 31
        Me.chkActSimTbd.UseVisualStyleBackColor = True
        '
        'chkNotGenTbd
        '
        Me.chkNotGenTbd.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkNotGenTbd.AutoSize = True
        Me.chkNotGenTbd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkNotGenTbd.FlatAppearance.BorderSize = 0
        Me.chkNotGenTbd.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkNotGenTbd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkNotGenTbd.ImageKey = "dont"
        Me.chkNotGenTbd.ImageList = Me.imgs
        Me.chkNotGenTbd.Location = New System.Drawing.Point(86, 52)
        Me.chkNotGenTbd.Margin = New System.Windows.Forms.Padding(0)
        Me.chkNotGenTbd.Name = "chkNotGenTbd"
        Me.chkNotGenTbd.Size = New System.Drawing.Size(81, 20)
        Me.chkNotGenTbd.TabIndex = 27
        Me.chkNotGenTbd.UseVisualStyleBackColor = True
        '
        'chkNotSimTbd
        '
        Me.chkNotSimTbd.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkNotSimTbd.AutoSize = True
        Me.chkNotSimTbd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkNotSimTbd.FlatAppearance.BorderSize = 0
        Me.chkNotSimTbd.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkNotSimTbd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkNotSimTbd.ImageKey = "dont"
        Me.chkNotSimTbd.ImageList = Me.imgs
        Me.chkNotSimTbd.Location = New System.Drawing.Point(168, 52)
        Me.chkNotSimTbd.Margin = New System.Windows.Forms.Padding(0)
        Me.chkNotSimTbd.Name = "chkNotSimTbd"
        Me.chkNotSimTbd.Size = New System.Drawing.Size(81, 20)
        Me.chkNotSimTbd.TabIndex = 29
        Me.chkNotSimTbd.UseVisualStyleBackColor = True
        '
        'chkRefSimTbd
        '
        Me.chkRefSimTbd.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkRefSimTbd.AutoSize = True
        Me.chkRefSimTbd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkRefSimTbd.FlatAppearance.BorderSize = 0
        Me.chkRefSimTbd.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkRefSimTbd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRefSimTbd.ImageKey = "dont"
        Me.chkRefSimTbd.ImageList = Me.imgs
        Me.chkRefSimTbd.Location = New System.Drawing.Point(168, 73)
        Me.chkRefSimTbd.Margin = New System.Windows.Forms.Padding(0)
        Me.chkRefSimTbd.Name = "chkRefSimTbd"
        Me.chkRefSimTbd.Size = New System.Drawing.Size(81, 20)
        Me.chkRefSimTbd.TabIndex = 36
        Me.chkRefSimTbd.UseVisualStyleBackColor = True
        '
        'chkRefGenTbd
        '
        Me.chkRefGenTbd.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkRefGenTbd.AutoSize = True
        Me.chkRefGenTbd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkRefGenTbd.FlatAppearance.BorderSize = 0
        Me.chkRefGenTbd.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkRefGenTbd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRefGenTbd.ImageKey = "dont"
        Me.chkRefGenTbd.ImageList = Me.imgs
        Me.chkRefGenTbd.Location = New System.Drawing.Point(86, 73)
        Me.chkRefGenTbd.Margin = New System.Windows.Forms.Padding(0)
        Me.chkRefGenTbd.Name = "chkRefGenTbd"
        Me.chkRefGenTbd.Size = New System.Drawing.Size(81, 20)
        Me.chkRefGenTbd.TabIndex = 37
        Me.chkRefGenTbd.UseVisualStyleBackColor = True
        '
        'lblGenDoc
        '
        Me.lblGenDoc.AutoSize = True
        Me.lblGenDoc.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblGenDoc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblGenDoc.Location = New System.Drawing.Point(496, 2)
        Me.lblGenDoc.Margin = New System.Windows.Forms.Padding(0)
        Me.lblGenDoc.Name = "lblGenDoc"
        Me.lblGenDoc.Size = New System.Drawing.Size(81, 28)
        Me.lblGenDoc.TabIndex = 7
        Me.lblGenDoc.Text = "Produce" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Documentation"
        Me.lblGenDoc.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkActGenDoc
        '
        Me.chkActGenDoc.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkActGenDoc.AutoSize = True
        Me.chkActGenDoc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkActGenDoc.FlatAppearance.BorderSize = 0
        Me.chkActGenDoc.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkActGenDoc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkActGenDoc.ImageKey = "dont"
        Me.chkActGenDoc.ImageList = Me.imgs
        Me.chkActGenDoc.Location = New System.Drawing.Point(496, 31)
        Me.chkActGenDoc.Margin = New System.Windows.Forms.Padding(0)
        Me.chkActGenDoc.Name = "chkActGenDoc"
        Me.chkActGenDoc.Size = New System.Drawing.Size(81, 20)
        Me.chkActGenDoc.TabIndex = 28
        Me.chkActGenDoc.UseVisualStyleBackColor = True
        '
        'chkNotGenDoc
        '
        Me.chkNotGenDoc.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkNotGenDoc.AutoSize = True
        Me.chkNotGenDoc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkNotGenDoc.FlatAppearance.BorderSize = 0
        Me.chkNotGenDoc.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkNotGenDoc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkNotGenDoc.ImageKey = "dont"
        Me.chkNotGenDoc.ImageList = Me.imgs
        Me.chkNotGenDoc.Location = New System.Drawing.Point(496, 52)
        Me.chkNotGenDoc.Margin = New System.Windows.Forms.Padding(0)
        Me.chkNotGenDoc.Name = "chkNotGenDoc"
        Me.chkNotGenDoc.Size = New System.Drawing.Size(81, 20)
        Me.chkNotGenDoc.TabIndex = 33
        Me.chkNotGenDoc.UseVisualStyleBackColor = True
        '
        'chkRefGenDoc
        '
        Me.chkRefGenDoc.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkRefGenDoc.AutoSize = True
        Me.chkRefGenDoc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkRefGenDoc.FlatAppearance.BorderSize = 0
        Me.chkRefGenDoc.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkRefGenDoc.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRefGenDoc.ImageKey = "dont"
        Me.chkRefGenDoc.ImageList = Me.imgs
        Me.chkRefGenDoc.Location = New System.Drawing.Point(496, 73)
        Me.chkRefGenDoc.Margin = New System.Windows.Forms.Padding(0)
        Me.chkRefGenDoc.Name = "chkRefGenDoc"
        Me.chkRefGenDoc.Size = New System.Drawing.Size(81, 20)
        Me.chkRefGenDoc.TabIndex = 23
        Me.chkRefGenDoc.UseVisualStyleBackColor = True
        '
        'lblSimTPD
        '
        Me.lblSimTPD.AutoSize = True
        Me.lblSimTPD.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblSimTPD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSimTPD.Location = New System.Drawing.Point(414, 2)
        Me.lblSimTPD.Margin = New System.Windows.Forms.Padding(0)
        Me.lblSimTPD.Name = "lblSimTPD"
        Me.lblSimTPD.Size = New System.Drawing.Size(81, 28)
        Me.lblSimTPD.TabIndex = 6
        Me.lblSimTPD.Text = "Simulate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Systems"
        Me.lblSimTPD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkActSimSys
        '
        Me.chkActSimSys.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkActSimSys.AutoSize = True
        Me.chkActSimSys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkActSimSys.FlatAppearance.BorderSize = 0
        Me.chkActSimSys.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkActSimSys.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkActSimSys.ImageKey = "dont"
        Me.chkActSimSys.ImageList = Me.imgs
        Me.chkActSimSys.Location = New System.Drawing.Point(414, 31)
        Me.chkActSimSys.Margin = New System.Windows.Forms.Padding(0)
        Me.chkActSimSys.Name = "chkActSimSys"
        Me.chkActSimSys.Size = New System.Drawing.Size(81, 20)
        Me.chkActSimSys.TabIndex = 26
        Me.chkActSimSys.UseVisualStyleBackColor = True
        '
        'chkNotSimSys
        '
        Me.chkNotSimSys.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkNotSimSys.AutoSize = True
        Me.chkNotSimSys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkNotSimSys.FlatAppearance.BorderSize = 0
        Me.chkNotSimSys.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkNotSimSys.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkNotSimSys.ImageKey = "dont"
        Me.chkNotSimSys.ImageList = Me.imgs
        Me.chkNotSimSys.Location = New System.Drawing.Point(414, 52)
        Me.chkNotSimSys.Margin = New System.Windows.Forms.Padding(0)
        Me.chkNotSimSys.Name = "chkNotSimSys"
        Me.chkNotSimSys.Size = New System.Drawing.Size(81, 20)
        Me.chkNotSimSys.TabIndex = 32
        Me.chkNotSimSys.UseVisualStyleBackColor = True
        '
        'chkRefSimSys
        '
        Me.chkRefSimSys.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkRefSimSys.AutoSize = True
        Me.chkRefSimSys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkRefSimSys.FlatAppearance.BorderSize = 0
        Me.chkRefSimSys.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkRefSimSys.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRefSimSys.ImageKey = "dont"
        Me.chkRefSimSys.ImageList = Me.imgs
        Me.chkRefSimSys.Location = New System.Drawing.Point(414, 73)
        Me.chkRefSimSys.Margin = New System.Windows.Forms.Padding(0)
        Me.chkRefSimSys.Name = "chkRefSimSys"
        Me.chkRefSimSys.Size = New System.Drawing.Size(81, 20)
        Me.chkRefSimSys.TabIndex = 35
        Me.chkRefSimSys.UseVisualStyleBackColor = True
        '
        'lblGenTPD
        '
        Me.lblGenTPD.AutoSize = True
        Me.lblGenTPD.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblGenTPD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblGenTPD.Location = New System.Drawing.Point(332, 2)
        Me.lblGenTPD.Margin = New System.Windows.Forms.Padding(0)
        Me.lblGenTPD.Name = "lblGenTPD"
        Me.lblGenTPD.Size = New System.Drawing.Size(81, 28)
        Me.lblGenTPD.TabIndex = 5
        Me.lblGenTPD.Text = "Generate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Systems"
        Me.lblGenTPD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkActGenSys
        '
        Me.chkActGenSys.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkActGenSys.AutoSize = True
        Me.chkActGenSys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkActGenSys.FlatAppearance.BorderSize = 0
        Me.chkActGenSys.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkActGenSys.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkActGenSys.ImageKey = "dont"
        Me.chkActGenSys.ImageList = Me.imgs
        Me.chkActGenSys.Location = New System.Drawing.Point(332, 31)
        Me.chkActGenSys.Margin = New System.Windows.Forms.Padding(0)
        Me.chkActGenSys.Name = "chkActGenSys"
        Me.chkActGenSys.Size = New System.Drawing.Size(81, 20)
        Me.chkActGenSys.TabIndex = 24
        Me.chkActGenSys.UseVisualStyleBackColor = True
        '
        'chkNotGenSys
        '
        Me.chkNotGenSys.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkNotGenSys.AutoSize = True
        Me.chkNotGenSys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkNotGenSys.FlatAppearance.BorderSize = 0
        Me.chkNotGenSys.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkNotGenSys.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkNotGenSys.ImageKey = "dont"
        Me.chkNotGenSys.ImageList = Me.imgs
        Me.chkNotGenSys.Location = New System.Drawing.Point(332, 52)
        Me.chkNotGenSys.Margin = New System.Windows.Forms.Padding(0)
        Me.chkNotGenSys.Name = "chkNotGenSys"
        Me.chkNotGenSys.Size = New System.Drawing.Size(81, 20)
        Me.chkNotGenSys.TabIndex = 30
        Me.chkNotGenSys.UseVisualStyleBackColor = True
        '
        'chkRefGenSys
        '
        Me.chkRefGenSys.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkRefGenSys.AutoSize = True
        Me.chkRefGenSys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkRefGenSys.FlatAppearance.BorderSize = 0
        Me.chkRefGenSys.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkRefGenSys.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRefGenSys.ImageKey = "dont"
        Me.chkRefGenSys.ImageList = Me.imgs
        Me.chkRefGenSys.Location = New System.Drawing.Point(332, 73)
        Me.chkRefGenSys.Margin = New System.Windows.Forms.Padding(0)
        Me.chkRefGenSys.Name = "chkRefGenSys"
        Me.chkRefGenSys.Size = New System.Drawing.Size(81, 20)
        Me.chkRefGenSys.TabIndex = 34
        Me.chkRefGenSys.UseVisualStyleBackColor = True
        '
        'lblRetRes
        '
        Me.lblRetRes.AutoSize = True
        Me.lblRetRes.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblRetRes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRetRes.Location = New System.Drawing.Point(250, 2)
        Me.lblRetRes.Margin = New System.Windows.Forms.Padding(0)
        Me.lblRetRes.Name = "lblRetRes"
        Me.lblRetRes.Size = New System.Drawing.Size(81, 28)
        Me.lblRetRes.TabIndex = 38
        Me.lblRetRes.Text = "Retrieve Results"
        Me.lblRetRes.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkActRes
        '
        Me.chkActRes.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkActRes.AutoSize = True
        Me.chkActRes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkActRes.FlatAppearance.BorderSize = 0
        Me.chkActRes.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkActRes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkActRes.ImageKey = "dont"
        Me.chkActRes.ImageList = Me.imgs
        Me.chkActRes.Location = New System.Drawing.Point(250, 31)
        Me.chkActRes.Margin = New System.Windows.Forms.Padding(0)
        Me.chkActRes.Name = "chkActRes"
        Me.chkActRes.Size = New System.Drawing.Size(81, 20)
        Me.chkActRes.TabIndex = 39
        Me.chkActRes.UseVisualStyleBackColor = True
        '
        'chkNotRes
        '
        Me.chkNotRes.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkNotRes.AutoSize = True
        Me.chkNotRes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkNotRes.FlatAppearance.BorderSize = 0
        Me.chkNotRes.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkNotRes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkNotRes.ImageKey = "dont"
        Me.chkNotRes.ImageList = Me.imgs
        Me.chkNotRes.Location = New System.Drawing.Point(250, 52)
        Me.chkNotRes.Margin = New System.Windows.Forms.Padding(0)
        Me.chkNotRes.Name = "chkNotRes"
        Me.chkNotRes.Size = New System.Drawing.Size(81, 20)
        Me.chkNotRes.TabIndex = 40
        Me.chkNotRes.UseVisualStyleBackColor = True
        '
        'chkRefRes
        '
        Me.chkRefRes.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkRefRes.AutoSize = True
        Me.chkRefRes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkRefRes.FlatAppearance.BorderSize = 0
        Me.chkRefRes.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.HotTrack
        Me.chkRefRes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkRefRes.ImageKey = "dont"
        Me.chkRefRes.ImageList = Me.imgs
        Me.chkRefRes.Location = New System.Drawing.Point(250, 73)
        Me.chkRefRes.Margin = New System.Windows.Forms.Padding(0)
        Me.chkRefRes.Name = "chkRefRes"
        Me.chkRefRes.Size = New System.Drawing.Size(81, 20)
        Me.chkRefRes.TabIndex = 41
        Me.chkRefRes.UseVisualStyleBackColor = True
        '
        'cmbSourceSets
        '
        Me.cmbSourceSets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbSourceSets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSourceSets.FormattingEnabled = True
        Me.cmbSourceSets.Location = New System.Drawing.Point(3, 3)
        Me.cmbSourceSets.Name = "cmbSourceSets"
        Me.cmbSourceSets.Size = New System.Drawing.Size(580, 21)
        Me.cmbSourceSets.TabIndex = 2
        Me.ttGen.SetToolTip(Me.cmbSourceSets, "Select which source set to be working with for building generation and simulation" &
        "." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Note: Only applicable for multiple sour" &
        "ce set projects.")
        '
        'SplitContainer1
        '
        Me.tlpGeneration.SetColumnSpan(Me.SplitContainer1, 6)
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 247)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.tvwTasks)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.grpOutput)
        Me.SplitContainer1.Size = New System.Drawing.Size(793, 268)
        Me.SplitContainer1.SplitterDistance = 600
        Me.SplitContainer1.TabIndex = 11
        '
        'tvwTasks
        '
        Me.tvwTasks.BackColor = System.Drawing.SystemColors.Window
        Me.tvwTasks.Columns.Add(Me.colTask)
        Me.tvwTasks.Columns.Add(Me.colState)
        Me.tvwTasks.Columns.Add(Me.colProg)
        Me.tvwTasks.DefaultToolTipProvider = Nothing
        Me.tvwTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwTasks.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwTasks.FullRowSelect = True
        Me.tvwTasks.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwTasks.Location = New System.Drawing.Point(0, 0)
        Me.tvwTasks.Model = Nothing
        Me.tvwTasks.Name = "tvwTasks"
        Me.tvwTasks.NodeControls.Add(Me.nodIcon)
        Me.tvwTasks.NodeControls.Add(Me.nodName)
        Me.tvwTasks.NodeControls.Add(Me.nodState)
        Me.tvwTasks.NodeControls.Add(Me.nodProg)
        Me.tvwTasks.NodeControls.Add(Me.NodeStateIcon1)
        Me.tvwTasks.SelectedNode = Nothing
        Me.tvwTasks.Size = New System.Drawing.Size(600, 268)
        Me.tvwTasks.TabIndex = 2
        Me.tvwTasks.Text = "tvwTasks"
        Me.tvwTasks.UseColumns = True
        '
        'colTask
        '
        Me.colTask.Header = "Task"
        Me.colTask.SortOrder = System.Windows.Forms.SortOrder.None
        Me.colTask.TooltipText = Nothing
        Me.colTask.Width = 250
        '
        'colState
        '
        Me.colState.Header = "State"
        Me.colState.SortOrder = System.Windows.Forms.SortOrder.None
        Me.colState.TooltipText = Nothing
        Me.colState.Width = 120
        '
        'colProg
        '
        Me.colProg.Header = "Progress"
        Me.colProg.MaxColumnWidth = 175
        Me.colProg.MinColumnWidth = 175
        Me.colProg.SortOrder = System.Windows.Forms.SortOrder.None
        Me.colProg.TooltipText = Nothing
        Me.colProg.Width = 175
        '
        'nodIcon
        '
        Me.nodIcon.DataPropertyName = "Image"
        Me.nodIcon.LeftMargin = 1
        Me.nodIcon.ParentColumn = Me.colTask
        '
        'nodName
        '
        Me.nodName.DataPropertyName = "Name"
        Me.nodName.EditEnabled = False
        Me.nodName.IncrementalSearchEnabled = True
        Me.nodName.LeftMargin = 3
        Me.nodName.ParentColumn = Me.colTask
        Me.nodName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodState
        '
        Me.nodState.DataPropertyName = "State"
        Me.nodState.EditEnabled = False
        Me.nodState.IncrementalSearchEnabled = True
        Me.nodState.LeftMargin = 3
        Me.nodState.ParentColumn = Me.colState
        Me.nodState.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodProg
        '
        Me.nodProg.DataPropertyName = "Progress"
        Me.nodProg.LeftMargin = 1
        Me.nodProg.ParentColumn = Nothing
        '
        'NodeStateIcon1
        '
        Me.NodeStateIcon1.DataPropertyName = "Progress"
        Me.NodeStateIcon1.LeftMargin = 1
        Me.NodeStateIcon1.ParentColumn = Me.colProg
        '
        'grpOutput
        '
        Me.grpOutput.Controls.Add(Me.tvwOutput)
        Me.grpOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpOutput.Location = New System.Drawing.Point(0, 0)
        Me.grpOutput.Name = "grpOutput"
        Me.grpOutput.Size = New System.Drawing.Size(189, 268)
        Me.grpOutput.TabIndex = 0
        Me.grpOutput.TabStop = False
        Me.grpOutput.Text = "Output Information"
        '
        'tvwOutput
        '
        Me.tvwOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwOutput.FullRowSelect = True
        Me.tvwOutput.ImageIndex = 0
        Me.tvwOutput.ImageList = Me.imgOutput
        Me.tvwOutput.Location = New System.Drawing.Point(3, 16)
        Me.tvwOutput.Name = "tvwOutput"
        Me.tvwOutput.SelectedImageIndex = 0
        Me.tvwOutput.ShowRootLines = False
        Me.tvwOutput.Size = New System.Drawing.Size(183, 249)
        Me.tvwOutput.TabIndex = 0
        '
        'imgOutput
        '
        Me.imgOutput.ImageStream = CType(resources.GetObject("imgOutput.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgOutput.TransparentColor = System.Drawing.Color.Transparent
        Me.imgOutput.Images.SetKeyName(0, "info")
        Me.imgOutput.Images.SetKeyName(1, "error")
        Me.imgOutput.Images.SetKeyName(2, "line")
        Me.imgOutput.Images.SetKeyName(3, "fail")
        Me.imgOutput.Images.SetKeyName(4, "pass")
        Me.imgOutput.Images.SetKeyName(5, "lock")
        Me.imgOutput.Images.SetKeyName(6, "folder")
        Me.imgOutput.Images.SetKeyName(7, "save")
        Me.imgOutput.Images.SetKeyName(8, "done")
        Me.imgOutput.Images.SetKeyName(9, "tbdnew")
        Me.imgOutput.Images.SetKeyName(10, "tbdsim")
        Me.imgOutput.Images.SetKeyName(11, "tpdnew")
        Me.imgOutput.Images.SetKeyName(12, "tpdsim")
        Me.imgOutput.Images.SetKeyName(13, "report")
        Me.imgOutput.Images.SetKeyName(14, "start")
        Me.imgOutput.Images.SetKeyName(15, "sim")
        '
        'imgProgGreen
        '
        Me.imgProgGreen.ImageStream = CType(resources.GetObject("imgProgGreen.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgProgGreen.TransparentColor = System.Drawing.Color.Transparent
        Me.imgProgGreen.Images.SetKeyName(0, "prog0.png")
        Me.imgProgGreen.Images.SetKeyName(1, "prog1.png")
        Me.imgProgGreen.Images.SetKeyName(2, "prog2.png")
        Me.imgProgGreen.Images.SetKeyName(3, "prog3.png")
        Me.imgProgGreen.Images.SetKeyName(4, "prog4.png")
        Me.imgProgGreen.Images.SetKeyName(5, "prog5.png")
        Me.imgProgGreen.Images.SetKeyName(6, "prog6.png")
        Me.imgProgGreen.Images.SetKeyName(7, "prog7.png")
        Me.imgProgGreen.Images.SetKeyName(8, "prog8.png")
        Me.imgProgGreen.Images.SetKeyName(9, "prog9.png")
        Me.imgProgGreen.Images.SetKeyName(10, "prog10.png")
        Me.imgProgGreen.Images.SetKeyName(11, "prog11.png")
        Me.imgProgGreen.Images.SetKeyName(12, "prog12.png")
        Me.imgProgGreen.Images.SetKeyName(13, "prog13.png")
        Me.imgProgGreen.Images.SetKeyName(14, "prog14.png")
        Me.imgProgGreen.Images.SetKeyName(15, "prog15.png")
        Me.imgProgGreen.Images.SetKeyName(16, "progdone.png")
        '
        'imgProgBlu
        '
        Me.imgProgBlu.ImageStream = CType(resources.GetObject("imgProgBlu.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgProgBlu.TransparentColor = System.Drawing.Color.Transparent
        Me.imgProgBlu.Images.SetKeyName(0, "prog0.png")
        Me.imgProgBlu.Images.SetKeyName(1, "prog1.png")
        Me.imgProgBlu.Images.SetKeyName(2, "prog2.png")
        Me.imgProgBlu.Images.SetKeyName(3, "prog3.png")
        Me.imgProgBlu.Images.SetKeyName(4, "prog4.png")
        Me.imgProgBlu.Images.SetKeyName(5, "prog5.png")
        Me.imgProgBlu.Images.SetKeyName(6, "prog6.png")
        Me.imgProgBlu.Images.SetKeyName(7, "prog7.png")
        Me.imgProgBlu.Images.SetKeyName(8, "prog8.png")
        Me.imgProgBlu.Images.SetKeyName(9, "prog9.png")
        Me.imgProgBlu.Images.SetKeyName(10, "prog10.png")
        Me.imgProgBlu.Images.SetKeyName(11, "prog11.png")
        Me.imgProgBlu.Images.SetKeyName(12, "prog12.png")
        Me.imgProgBlu.Images.SetKeyName(13, "prog13.png")
        Me.imgProgBlu.Images.SetKeyName(14, "prog14.png")
        Me.imgProgBlu.Images.SetKeyName(15, "prog15.png")
        Me.imgProgBlu.Images.SetKeyName(16, "progdone.png")
        '
        'imgProgOrange
        '
        Me.imgProgOrange.ImageStream = CType(resources.GetObject("imgProgOrange.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgProgOrange.TransparentColor = System.Drawing.Color.Transparent
        Me.imgProgOrange.Images.SetKeyName(0, "prog0.png")
        Me.imgProgOrange.Images.SetKeyName(1, "prog1.png")
        Me.imgProgOrange.Images.SetKeyName(2, "prog2.png")
        Me.imgProgOrange.Images.SetKeyName(3, "prog3.png")
        Me.imgProgOrange.Images.SetKeyName(4, "prog4.png")
        Me.imgProgOrange.Images.SetKeyName(5, "prog5.png")
        Me.imgProgOrange.Images.SetKeyName(6, "prog6.png")
        Me.imgProgOrange.Images.SetKeyName(7, "prog7.png")
        Me.imgProgOrange.Images.SetKeyName(8, "prog8.png")
        Me.imgProgOrange.Images.SetKeyName(9, "prog9.png")
        Me.imgProgOrange.Images.SetKeyName(10, "prog10.png")
        Me.imgProgOrange.Images.SetKeyName(11, "prog11.png")
        Me.imgProgOrange.Images.SetKeyName(12, "prog12.png")
        Me.imgProgOrange.Images.SetKeyName(13, "prog13.png")
        Me.imgProgOrange.Images.SetKeyName(14, "prog14.png")
        Me.imgProgOrange.Images.SetKeyName(15, "prog15.png")
        Me.imgProgOrange.Images.SetKeyName(16, "progdone.png")
        '
        'pnlGeneration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlpGeneration)
        Me.Name = "pnlGeneration"
        Me.Size = New System.Drawing.Size(799, 550)
        Me.tlpGeneration.ResumeLayout(False)
        Me.tlpGeneration.PerformLayout()
        Me.grpRun.ResumeLayout(False)
        Me.grpRun.PerformLayout()
        Me.tlpRun.ResumeLayout(False)
        Me.tlpRun.PerformLayout()
        Me.grpGen.ResumeLayout(False)
        Me.tlpGenOpt.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGen.ResumeLayout(False)
        Me.tlpGen.ResumeLayout(False)
        Me.tlpGen.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.grpOutput.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
