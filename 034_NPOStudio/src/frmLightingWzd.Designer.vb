Partial Class frmLightingWzd
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLightingWzd))
        Me.imgIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuLightedArea = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miSetLighted = New System.Windows.Forms.ToolStripMenuItem()
        Me.miSetUnlighted = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpaceType = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.bgw = New System.ComponentModel.BackgroundWorker()
        Me.bgwImport = New System.ComponentModel.BackgroundWorker()
        Me.wzdLighting = New EDSL.Controls.Wizard.WizardForm()
        Me.WizardWelcomePage1 = New EDSL.Controls.Wizard.WizardWelcomePage()
        Me.WizardPageBase4 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.txtProg = New System.Windows.Forms.Label()
        Me.prgLoading = New System.Windows.Forms.ProgressBar()
        Me.txtTBDFile = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.WizardPageBase1 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbRegulation = New System.Windows.Forms.ComboBox()
        Me.chkProRata = New System.Windows.Forms.CheckBox()
        Me.rbnSpaceBySpace = New System.Windows.Forms.RadioButton()
        Me.rbnBuildingArea = New System.Windows.Forms.RadioButton()
        Me.WizardPageBase2 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tvaZones = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcName = New EDSL.Controls.Tree.TreeColumn()
        Me.tcType = New EDSL.Controls.Tree.TreeColumn()
        Me.tcLighted = New EDSL.Controls.Tree.TreeColumn()
        Me.tcAtriumHeight = New EDSL.Controls.Tree.TreeColumn()
        Me.tcRCH = New EDSL.Controls.Tree.TreeColumn()
        Me.tcRCRCalc = New EDSL.Controls.Tree.TreeColumn()
        Me.tcRCRLimit = New EDSL.Controls.Tree.TreeColumn()
        Me.tcRCRExceeded = New EDSL.Controls.Tree.TreeColumn()
        Me.tcOSFlag = New EDSL.Controls.Tree.TreeColumn()
        Me.nodIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodType = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodLighted = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodAtriumHeight = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodRCH = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodRCR = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodRCRLimit = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodRCRExceeded = New EDSL.Controls.Tree.NodeControls.NodeComboBox()
        Me.nodOSFlag = New EDSL.Controls.Tree.NodeControls.NodeCheckBox()
        Me.cmbBuildingType = New System.Windows.Forms.ComboBox()
        Me.WizardPageBase3 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.lstOutput = New System.Windows.Forms.ListView()
        Me.colTask = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.mnuLightedArea.SuspendLayout()
        Me.WizardPageBase4.SuspendLayout()
        Me.WizardPageBase1.SuspendLayout()
        Me.WizardPageBase2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.WizardPageBase3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'imgIcons
        '
        Me.imgIcons.ImageStream = CType(resources.GetObject("imgIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.imgIcons.Images.SetKeyName(0, "zonegroup")
        Me.imgIcons.Images.SetKeyName(1, "zone")
        Me.imgIcons.Images.SetKeyName(2, "line")
        Me.imgIcons.Images.SetKeyName(3, "tick")
        '
        'mnuLightedArea
        '
        Me.mnuLightedArea.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miSetLighted, Me.miSetUnlighted})
        Me.mnuLightedArea.Name = "mnuLightedArea"
        Me.mnuLightedArea.Size = New System.Drawing.Size(179, 48)
        '
        'miSetLighted
        '
        Me.miSetLighted.Name = "miSetLighted"
        Me.miSetLighted.Size = New System.Drawing.Size(178, 22)
        Me.miSetLighted.Text = "Set as Lighted Area"
        '
        'miSetUnlighted
        '
        Me.miSetUnlighted.Name = "miSetUnlighted"
        Me.miSetUnlighted.Size = New System.Drawing.Size(178, 22)
        Me.miSetUnlighted.Text = "Set as Unlighted Area"
        '
        'mnuSpaceType
        '
        Me.mnuSpaceType.Name = "mnuSpaceType"
        Me.mnuSpaceType.Size = New System.Drawing.Size(61, 4)
        '
        'bgw
        '
        Me.bgw.WorkerReportsProgress = True
        '
        'bgwImport
        '
        Me.bgwImport.WorkerReportsProgress = True
        '
        'wzdLighting
        '
        Me.wzdLighting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzdLighting.Location = New System.Drawing.Point(0, 0)
        Me.wzdLighting.Margin = New System.Windows.Forms.Padding(4)
        Me.wzdLighting.Name = "wzdLighting"
        Me.wzdLighting.PageIndex = 3
        Me.wzdLighting.Pages.AddRange(New EDSL.Controls.Wizard.WizardPageBase() {Me.WizardWelcomePage1, Me.WizardPageBase4, Me.WizardPageBase1, Me.WizardPageBase2, Me.WizardPageBase3})
        Me.wzdLighting.Size = New System.Drawing.Size(1056, 705)
        Me.wzdLighting.TabIndex = 0
        '
        'WizardWelcomePage1
        '
        Me.WizardWelcomePage1.BackColor = System.Drawing.Color.White
        Me.WizardWelcomePage1.Description = "This wizard will guide you through the process of generating the baseline lightin" &
    "g gains."
        Me.WizardWelcomePage1.Description2 = ""
        Me.WizardWelcomePage1.HeaderImage = CType(resources.GetObject("WizardWelcomePage1.HeaderImage"), System.Drawing.Image)
        Me.WizardWelcomePage1.Index = 0
        Me.WizardWelcomePage1.Margin = New System.Windows.Forms.Padding(4)
        Me.WizardWelcomePage1.Name = "WizardWelcomePage1"
        Me.WizardWelcomePage1.Size = New System.Drawing.Size(1056, 658)
        Me.WizardWelcomePage1.TabIndex = 0
        Me.WizardWelcomePage1.Title = "Baseline Lighting Wizard"
        Me.WizardWelcomePage1.WizardPageParent = Me.wzdLighting
        '
        'WizardPageBase4
        '
        Me.WizardPageBase4.Controls.Add(Me.txtProg)
        Me.WizardPageBase4.Controls.Add(Me.prgLoading)
        Me.WizardPageBase4.Controls.Add(Me.txtTBDFile)
        Me.WizardPageBase4.Controls.Add(Me.Label1)
        Me.WizardPageBase4.Description = "Updates to the source tbd are being imported to the project."
        Me.WizardPageBase4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase4.Index = 1
        Me.WizardPageBase4.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase4.Name = "WizardPageBase4"
        Me.WizardPageBase4.Size = New System.Drawing.Size(1040, 594)
        Me.WizardPageBase4.TabIndex = 0
        Me.WizardPageBase4.Title = "Importing TBD File"
        Me.WizardPageBase4.WizardPageParent = Me.wzdLighting
        '
        'txtProg
        '
        Me.txtProg.AutoSize = True
        Me.txtProg.Location = New System.Drawing.Point(125, 213)
        Me.txtProg.Name = "txtProg"
        Me.txtProg.Size = New System.Drawing.Size(84, 13)
        Me.txtProg.TabIndex = 8
        Me.txtProg.Text = "[import progress]"
        '
        'prgLoading
        '
        Me.prgLoading.Location = New System.Drawing.Point(128, 233)
        Me.prgLoading.Name = "prgLoading"
        Me.prgLoading.Size = New System.Drawing.Size(517, 18)
        Me.prgLoading.TabIndex = 7
        '
        'txtTBDFile
        '
        Me.txtTBDFile.Location = New System.Drawing.Point(128, 149)
        Me.txtTBDFile.Multiline = True
        Me.txtTBDFile.Name = "txtTBDFile"
        Me.txtTBDFile.ReadOnly = True
        Me.txtTBDFile.Size = New System.Drawing.Size(517, 47)
        Me.txtTBDFile.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(125, 133)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "TBD File Path:"
        '
        'WizardPageBase1
        '
        Me.WizardPageBase1.Controls.Add(Me.Label2)
        Me.WizardPageBase1.Controls.Add(Me.cmbRegulation)
        Me.WizardPageBase1.Controls.Add(Me.chkProRata)
        Me.WizardPageBase1.Controls.Add(Me.rbnSpaceBySpace)
        Me.WizardPageBase1.Controls.Add(Me.rbnBuildingArea)
        Me.WizardPageBase1.Description = "Choose between the Building Area Method and the Space By Space method."
        Me.WizardPageBase1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase1.Index = 2
        Me.WizardPageBase1.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase1.Name = "WizardPageBase1"
        Me.WizardPageBase1.Size = New System.Drawing.Size(1040, 594)
        Me.WizardPageBase1.TabIndex = 0
        Me.WizardPageBase1.Title = "Select Lighting Method"
        Me.WizardPageBase1.WizardPageParent = Me.wzdLighting
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(94, 87)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Regulation"
        '
        'cmbRegulation
        '
        Me.cmbRegulation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRegulation.FormattingEnabled = True
        Me.cmbRegulation.Location = New System.Drawing.Point(158, 84)
        Me.cmbRegulation.Name = "cmbRegulation"
        Me.cmbRegulation.Size = New System.Drawing.Size(163, 21)
        Me.cmbRegulation.TabIndex = 4
        '
        'chkProRata
        '
        Me.chkProRata.AutoSize = True
        Me.chkProRata.Location = New System.Drawing.Point(97, 233)
        Me.chkProRata.Name = "chkProRata"
        Me.chkProRata.Size = New System.Drawing.Size(337, 17)
        Me.chkProRata.TabIndex = 2
        Me.chkProRata.Text = "Pro rata the LPD based on lighting profile in the proposed building."
        Me.chkProRata.UseVisualStyleBackColor = True
        '
        'rbnSpaceBySpace
        '
        Me.rbnSpaceBySpace.AutoSize = True
        Me.rbnSpaceBySpace.Location = New System.Drawing.Point(97, 170)
        Me.rbnSpaceBySpace.Name = "rbnSpaceBySpace"
        Me.rbnSpaceBySpace.Size = New System.Drawing.Size(144, 17)
        Me.rbnSpaceBySpace.TabIndex = 1
        Me.rbnSpaceBySpace.TabStop = True
        Me.rbnSpaceBySpace.Text = "Space By Space Method"
        Me.rbnSpaceBySpace.UseVisualStyleBackColor = True
        '
        'rbnBuildingArea
        '
        Me.rbnBuildingArea.AutoSize = True
        Me.rbnBuildingArea.Location = New System.Drawing.Point(97, 147)
        Me.rbnBuildingArea.Name = "rbnBuildingArea"
        Me.rbnBuildingArea.Size = New System.Drawing.Size(126, 17)
        Me.rbnBuildingArea.TabIndex = 0
        Me.rbnBuildingArea.TabStop = True
        Me.rbnBuildingArea.Text = "Building Area Method"
        Me.rbnBuildingArea.UseVisualStyleBackColor = True
        '
        'WizardPageBase2
        '
        Me.WizardPageBase2.Controls.Add(Me.TableLayoutPanel1)
        Me.WizardPageBase2.Description = "Select Lighting Zones Space Types or Building Type"
        Me.WizardPageBase2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase2.Index = 3
        Me.WizardPageBase2.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase2.Name = "WizardPageBase2"
        Me.WizardPageBase2.Size = New System.Drawing.Size(1040, 594)
        Me.WizardPageBase2.TabIndex = 0
        Me.WizardPageBase2.Title = "Lighting Zones"
        Me.WizardPageBase2.WizardPageParent = Me.wzdLighting
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.tvaZones, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbBuildingType, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 5.627706!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 94.37229!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1040, 594)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'tvaZones
        '
        Me.tvaZones.BackColor = System.Drawing.SystemColors.Window
        Me.tvaZones.Columns.Add(Me.tcName)
        Me.tvaZones.Columns.Add(Me.tcType)
        Me.tvaZones.Columns.Add(Me.tcLighted)
        Me.tvaZones.Columns.Add(Me.tcAtriumHeight)
        Me.tvaZones.Columns.Add(Me.tcRCH)
        Me.tvaZones.Columns.Add(Me.tcRCRCalc)
        Me.tvaZones.Columns.Add(Me.tcRCRLimit)
        Me.tvaZones.Columns.Add(Me.tcRCRExceeded)
        Me.tvaZones.Columns.Add(Me.tcOSFlag)
        Me.TableLayoutPanel1.SetColumnSpan(Me.tvaZones, 2)
        Me.tvaZones.DefaultToolTipProvider = Nothing
        Me.tvaZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaZones.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaZones.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaZones.Location = New System.Drawing.Point(3, 36)
        Me.tvaZones.Model = Nothing
        Me.tvaZones.Name = "tvaZones"
        Me.tvaZones.NodeControls.Add(Me.nodIcon)
        Me.tvaZones.NodeControls.Add(Me.nodName)
        Me.tvaZones.NodeControls.Add(Me.nodType)
        Me.tvaZones.NodeControls.Add(Me.nodLighted)
        Me.tvaZones.NodeControls.Add(Me.nodAtriumHeight)
        Me.tvaZones.NodeControls.Add(Me.nodRCH)
        Me.tvaZones.NodeControls.Add(Me.nodRCR)
        Me.tvaZones.NodeControls.Add(Me.nodRCRLimit)
        Me.tvaZones.NodeControls.Add(Me.nodRCRExceeded)
        Me.tvaZones.NodeControls.Add(Me.nodOSFlag)
        Me.tvaZones.SelectedNode = Nothing
        Me.tvaZones.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaZones.Size = New System.Drawing.Size(1034, 555)
        Me.tvaZones.TabIndex = 1
        Me.tvaZones.Text = "TreeViewAdv1"
        Me.tvaZones.UseColumns = True
        '
        'tcName
        '
        Me.tcName.Header = "Name"
        Me.tcName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcName.TooltipText = Nothing
        Me.tcName.Width = 200
        '
        'tcType
        '
        Me.tcType.Header = "Type"
        Me.tcType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcType.TooltipText = Nothing
        Me.tcType.Width = 300
        '
        'tcLighted
        '
        Me.tcLighted.Header = "Lighted?"
        Me.tcLighted.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcLighted.TooltipText = Nothing
        Me.tcLighted.Width = 100
        '
        'tcAtriumHeight
        '
        Me.tcAtriumHeight.Header = "Atrium Height"
        Me.tcAtriumHeight.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcAtriumHeight.TooltipText = Nothing
        Me.tcAtriumHeight.Width = 100
        '
        'tcRCH
        '
        Me.tcRCH.Header = "Room Cavity Height"
        Me.tcRCH.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcRCH.TooltipText = Nothing
        Me.tcRCH.Width = 115
        '
        'tcRCRCalc
        '
        Me.tcRCRCalc.Header = "RCR"
        Me.tcRCRCalc.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcRCRCalc.TooltipText = Nothing
        Me.tcRCRCalc.Width = 75
        '
        'tcRCRLimit
        '
        Me.tcRCRLimit.Header = "RCR Limit"
        Me.tcRCRLimit.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcRCRLimit.TooltipText = Nothing
        Me.tcRCRLimit.Width = 75
        '
        'tcRCRExceeded
        '
        Me.tcRCRExceeded.Header = "RCR Exceeded?"
        Me.tcRCRExceeded.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcRCRExceeded.TooltipText = Nothing
        Me.tcRCRExceeded.Width = 150
        '
        'tcOSFlag
        '
        Me.tcOSFlag.Header = "manual-ON or partial-auto-ON Occupancy Sensor"
        Me.tcOSFlag.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcOSFlag.TooltipText = Nothing
        Me.tcOSFlag.Width = 150
        '
        'nodIcon
        '
        Me.nodIcon.DataPropertyName = "Image"
        Me.nodIcon.LeftMargin = 1
        Me.nodIcon.ParentColumn = Me.tcName
        '
        'nodName
        '
        Me.nodName.DataPropertyName = "Name"
        Me.nodName.EditEnabled = False
        Me.nodName.IncrementalSearchEnabled = True
        Me.nodName.LeftMargin = 3
        Me.nodName.ParentColumn = Me.tcName
        '
        'nodType
        '
        Me.nodType.DataPropertyName = "Type"
        Me.nodType.EditEnabled = False
        Me.nodType.IncrementalSearchEnabled = True
        Me.nodType.LeftMargin = 3
        Me.nodType.ParentColumn = Me.tcType
        '
        'nodLighted
        '
        Me.nodLighted.DataPropertyName = "Lighted"
        Me.nodLighted.EditEnabled = False
        Me.nodLighted.IncrementalSearchEnabled = True
        Me.nodLighted.LeftMargin = 3
        Me.nodLighted.ParentColumn = Me.tcLighted
        '
        'nodAtriumHeight
        '
        Me.nodAtriumHeight.DataPropertyName = "AtriumHeight"
        Me.nodAtriumHeight.IncrementalSearchEnabled = True
        Me.nodAtriumHeight.LeftMargin = 3
        Me.nodAtriumHeight.ParentColumn = Me.tcAtriumHeight
        '
        'nodRCH
        '
        Me.nodRCH.DataPropertyName = "RCH"
        Me.nodRCH.IncrementalSearchEnabled = True
        Me.nodRCH.LeftMargin = 3
        Me.nodRCH.ParentColumn = Me.tcRCH
        '
        'nodRCR
        '
        Me.nodRCR.DataPropertyName = "RCR"
        Me.nodRCR.EditEnabled = False
        Me.nodRCR.IncrementalSearchEnabled = True
        Me.nodRCR.LeftMargin = 3
        Me.nodRCR.ParentColumn = Me.tcRCRCalc
        '
        'nodRCRLimit
        '
        Me.nodRCRLimit.DataPropertyName = "RCRLimit"
        Me.nodRCRLimit.EditEnabled = False
        Me.nodRCRLimit.IncrementalSearchEnabled = True
        Me.nodRCRLimit.LeftMargin = 3
        Me.nodRCRLimit.ParentColumn = Me.tcRCRLimit
        '
        'nodRCRExceeded
        '
        Me.nodRCRExceeded.DataPropertyName = "RCRExceeded"
        Me.nodRCRExceeded.DropDownItems.Add("Default")
        Me.nodRCRExceeded.DropDownItems.Add("RCR Exceeded")
        Me.nodRCRExceeded.DropDownItems.Add("RCR Exceeded (User)")
        Me.nodRCRExceeded.EditOnClick = True
        Me.nodRCRExceeded.IncrementalSearchEnabled = True
        Me.nodRCRExceeded.LeftMargin = 3
        Me.nodRCRExceeded.ParentColumn = Me.tcRCRExceeded
        '
        'nodOSFlag
        '
        Me.nodOSFlag.DataPropertyName = "OccupancySensorFlag"
        Me.nodOSFlag.LeftMargin = 0
        Me.nodOSFlag.ParentColumn = Me.tcOSFlag
        '
        'cmbBuildingType
        '
        Me.cmbBuildingType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbBuildingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuildingType.FormattingEnabled = True
        Me.cmbBuildingType.Location = New System.Drawing.Point(3, 3)
        Me.cmbBuildingType.Name = "cmbBuildingType"
        Me.cmbBuildingType.Size = New System.Drawing.Size(1034, 21)
        Me.cmbBuildingType.TabIndex = 4
        '
        'WizardPageBase3
        '
        Me.WizardPageBase3.Controls.Add(Me.TableLayoutPanel2)
        Me.WizardPageBase3.Description = "Click Run to adjust the Baseline Lighting Gain"
        Me.WizardPageBase3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase3.HideNextButton = True
        Me.WizardPageBase3.Index = 4
        Me.WizardPageBase3.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase3.Name = "WizardPageBase3"
        Me.WizardPageBase3.Size = New System.Drawing.Size(1040, 594)
        Me.WizardPageBase3.TabIndex = 0
        Me.WizardPageBase3.Title = "Adjust Baseline Lighting Gain"
        Me.WizardPageBase3.WizardPageParent = Me.wzdLighting
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btnRun, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lstOutput, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(1040, 594)
        Me.TableLayoutPanel2.TabIndex = 5
        '
        'btnRun
        '
        Me.btnRun.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnRun.Image = CType(resources.GetObject("btnRun.Image"), System.Drawing.Image)
        Me.btnRun.Location = New System.Drawing.Point(945, 542)
        Me.btnRun.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(75, 23)
        Me.btnRun.TabIndex = 4
        Me.btnRun.Text = "Run"
        Me.btnRun.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRun.UseVisualStyleBackColor = True
        '
        'lstOutput
        '
        Me.lstOutput.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTask})
        Me.lstOutput.LargeImageList = Me.imgIcons
        Me.lstOutput.Location = New System.Drawing.Point(20, 20)
        Me.lstOutput.Margin = New System.Windows.Forms.Padding(20)
        Me.lstOutput.Name = "lstOutput"
        Me.lstOutput.Size = New System.Drawing.Size(736, 342)
        Me.lstOutput.SmallImageList = Me.imgIcons
        Me.lstOutput.TabIndex = 3
        Me.lstOutput.UseCompatibleStateImageBehavior = False
        Me.lstOutput.View = System.Windows.Forms.View.Details
        '
        'colTask
        '
        Me.colTask.Text = "Task"
        Me.colTask.Width = 512
        '
        'frmLightingWzd
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1056, 705)
        Me.Controls.Add(Me.wzdLighting)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmLightingWzd"
        Me.Text = "Baseline Lighting Wizard"
        Me.mnuLightedArea.ResumeLayout(False)
        Me.WizardPageBase4.ResumeLayout(False)
        Me.WizardPageBase4.PerformLayout()
        Me.WizardPageBase1.ResumeLayout(False)
        Me.WizardPageBase1.PerformLayout()
        Me.WizardPageBase2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.WizardPageBase3.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
