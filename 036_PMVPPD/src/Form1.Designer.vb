Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.OpenFileDialogTSD = New System.Windows.Forms.OpenFileDialog()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblUpper = New System.Windows.Forms.Label()
        Me.lblLower = New System.Windows.Forms.Label()
        Me.txtCloUpper = New System.Windows.Forms.TextBox()
        Me.txtAirVelUpper = New System.Windows.Forms.TextBox()
        Me.txtCloLower = New System.Windows.Forms.TextBox()
        Me.txtAirVelLower = New System.Windows.Forms.TextBox()
        Me.lblClothing = New System.Windows.Forms.Label()
        Me.lblAirSpeed = New System.Windows.Forms.Label()
        Me.txtExtWork = New System.Windows.Forms.TextBox()
        Me.txtMetRate = New System.Windows.Forms.TextBox()
        Me.lblExtwork = New System.Windows.Forms.Label()
        Me.lblMet = New System.Windows.Forms.Label()
        Me.TreeColumn1 = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeIcon2 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.TreeColumn2 = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeTextBox2 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.gbxAvailableZones = New System.Windows.Forms.GroupBox()
        Me.tvwAvailableZones = New EDSL.Controls.Tree.TreeViewAdv()
        Me.NodeIcon1 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.NodeTextBox1 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.lblFile = New System.Windows.Forms.Label()
        Me.txtFilePath = New System.Windows.Forms.TextBox()
        Me.btnOpenFileDialog = New System.Windows.Forms.Button()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.SaveFileDialogXLSX = New System.Windows.Forms.SaveFileDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCalculate = New System.Windows.Forms.Button()
        Me.gbxUsedZones = New System.Windows.Forms.GroupBox()
        Me.tvwReportZones = New EDSL.Controls.Tree.TreeViewAdv()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.cbxOutputHourly = New System.Windows.Forms.CheckBox()
        Me.cbxOutputGraphs = New System.Windows.Forms.CheckBox()
        Me.btnSaveSettings = New System.Windows.Forms.Button()
        Me.btnDefaults = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStartDay = New System.Windows.Forms.Label()
        Me.lblEndDay = New System.Windows.Forms.Label()
        Me.txtStartDay = New System.Windows.Forms.TextBox()
        Me.TxtEndDay = New System.Windows.Forms.TextBox()
        Me.gbxPmvIncrement = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.radPoint5 = New System.Windows.Forms.RadioButton()
        Me.radPoint25 = New System.Windows.Forms.RadioButton()
        Me.treeViewImages = New System.Windows.Forms.ImageList(Me.components)
        Me.gbxAvailableZones.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.gbxUsedZones.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.gbxPmvIncrement.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialogTSD
        '
        Me.OpenFileDialogTSD.FileName = "OpenFileDialog1"
        '
        'ProgressBar1
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.ProgressBar1, 2)
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgressBar1.Location = New System.Drawing.Point(3, 630)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(949, 24)
        Me.ProgressBar1.TabIndex = 19
        '
        'lblUpper
        '
        Me.lblUpper.AutoSize = True
        Me.lblUpper.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpper.Location = New System.Drawing.Point(413, 0)
        Me.lblUpper.Name = "lblUpper"
        Me.lblUpper.Size = New System.Drawing.Size(43, 17)
        Me.lblUpper.TabIndex = 14
        Me.lblUpper.Text = "Upper"
        '
        'lblLower
        '
        Me.lblLower.AutoSize = True
        Me.lblLower.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLower.Location = New System.Drawing.Point(363, 0)
        Me.lblLower.Name = "lblLower"
        Me.lblLower.Size = New System.Drawing.Size(43, 17)
        Me.lblLower.TabIndex = 13
        Me.lblLower.Text = "Lower"
        '
        'txtCloUpper
        '
        Me.txtCloUpper.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCloUpper.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCloUpper.Location = New System.Drawing.Point(413, 53)
        Me.txtCloUpper.Name = "txtCloUpper"
        Me.txtCloUpper.Size = New System.Drawing.Size(44, 24)
        Me.txtCloUpper.TabIndex = 12
        Me.txtCloUpper.Text = "0.95"
        Me.txtCloUpper.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtAirVelUpper
        '
        Me.txtAirVelUpper.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAirVelUpper.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAirVelUpper.Location = New System.Drawing.Point(413, 23)
        Me.txtAirVelUpper.Name = "txtAirVelUpper"
        Me.txtAirVelUpper.Size = New System.Drawing.Size(44, 24)
        Me.txtAirVelUpper.TabIndex = 11
        Me.txtAirVelUpper.Text = "0.3"
        Me.txtAirVelUpper.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCloLower
        '
        Me.txtCloLower.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCloLower.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCloLower.Location = New System.Drawing.Point(363, 53)
        Me.txtCloLower.Name = "txtCloLower"
        Me.txtCloLower.Size = New System.Drawing.Size(44, 24)
        Me.txtCloLower.TabIndex = 10
        Me.txtCloLower.Text = "0.6"
        Me.txtCloLower.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtAirVelLower
        '
        Me.txtAirVelLower.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtAirVelLower.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAirVelLower.Location = New System.Drawing.Point(363, 23)
        Me.txtAirVelLower.Name = "txtAirVelLower"
        Me.txtAirVelLower.Size = New System.Drawing.Size(44, 24)
        Me.txtAirVelLower.TabIndex = 9
        Me.txtAirVelLower.Text = "0.15"
        Me.txtAirVelLower.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblClothing
        '
        Me.lblClothing.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblClothing.AutoSize = True
        Me.lblClothing.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblClothing.Location = New System.Drawing.Point(233, 56)
        Me.lblClothing.Name = "lblClothing"
        Me.lblClothing.Size = New System.Drawing.Size(120, 17)
        Me.lblClothing.TabIndex = 8
        Me.lblClothing.Text = "Clothing Value (Clo):"
        '
        'lblAirSpeed
        '
        Me.lblAirSpeed.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblAirSpeed.AutoSize = True
        Me.lblAirSpeed.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAirSpeed.Location = New System.Drawing.Point(233, 26)
        Me.lblAirSpeed.Name = "lblAirSpeed"
        Me.lblAirSpeed.Size = New System.Drawing.Size(97, 17)
        Me.lblAirSpeed.TabIndex = 7
        Me.lblAirSpeed.Text = "Air Speed (m/s):"
        '
        'txtExtWork
        '
        Me.txtExtWork.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtExtWork.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExtWork.Location = New System.Drawing.Point(153, 53)
        Me.txtExtWork.Name = "txtExtWork"
        Me.txtExtWork.Size = New System.Drawing.Size(44, 24)
        Me.txtExtWork.TabIndex = 6
        Me.txtExtWork.Text = "0"
        Me.txtExtWork.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMetRate
        '
        Me.txtMetRate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMetRate.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMetRate.Location = New System.Drawing.Point(153, 23)
        Me.txtMetRate.Name = "txtMetRate"
        Me.txtMetRate.Size = New System.Drawing.Size(44, 24)
        Me.txtMetRate.TabIndex = 5
        Me.txtMetRate.Text = "1.2"
        Me.txtMetRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblExtwork
        '
        Me.lblExtwork.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblExtwork.AutoSize = True
        Me.lblExtwork.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExtwork.Location = New System.Drawing.Point(3, 56)
        Me.lblExtwork.Name = "lblExtwork"
        Me.lblExtwork.Size = New System.Drawing.Size(126, 17)
        Me.lblExtwork.TabIndex = 4
        Me.lblExtwork.Text = "External Work (Met):"
        '
        'lblMet
        '
        Me.lblMet.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblMet.AutoSize = True
        Me.lblMet.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMet.Location = New System.Drawing.Point(3, 26)
        Me.lblMet.Name = "lblMet"
        Me.lblMet.Size = New System.Drawing.Size(134, 17)
        Me.lblMet.TabIndex = 3
        Me.lblMet.Text = "Metabolic Rate (Met):"
        '
        'TreeColumn1
        '
        Me.TreeColumn1.Header = "Zones"
        Me.TreeColumn1.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn1.TooltipText = Nothing
        Me.TreeColumn1.Width = 250
        '
        'NodeIcon2
        '
        Me.NodeIcon2.DataPropertyName = "Image"
        Me.NodeIcon2.LeftMargin = 1
        Me.NodeIcon2.ParentColumn = Me.TreeColumn2
        '
        'TreeColumn2
        '
        Me.TreeColumn2.Header = "Zones"
        Me.TreeColumn2.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn2.TooltipText = Nothing
        Me.TreeColumn2.Width = 300
        '
        'NodeTextBox2
        '
        Me.NodeTextBox2.DataPropertyName = "Text"
        Me.NodeTextBox2.EditEnabled = False
        Me.NodeTextBox2.IncrementalSearchEnabled = True
        Me.NodeTextBox2.LeftMargin = 3
        Me.NodeTextBox2.ParentColumn = Nothing
        '
        'gbxAvailableZones
        '
        Me.gbxAvailableZones.Controls.Add(Me.tvwAvailableZones)
        Me.gbxAvailableZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxAvailableZones.Location = New System.Drawing.Point(3, 188)
        Me.gbxAvailableZones.Name = "gbxAvailableZones"
        Me.gbxAvailableZones.Size = New System.Drawing.Size(471, 306)
        Me.gbxAvailableZones.TabIndex = 10
        Me.gbxAvailableZones.TabStop = False
        Me.gbxAvailableZones.Text = "Available Zones"
        '
        'tvwAvailableZones
        '
        Me.tvwAvailableZones.AllowDrop = True
        Me.tvwAvailableZones.BackColor = System.Drawing.SystemColors.Window
        Me.tvwAvailableZones.Columns.Add(Me.TreeColumn2)
        Me.tvwAvailableZones.DefaultToolTipProvider = Nothing
        Me.tvwAvailableZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwAvailableZones.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwAvailableZones.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwAvailableZones.Location = New System.Drawing.Point(3, 20)
        Me.tvwAvailableZones.Model = Nothing
        Me.tvwAvailableZones.Name = "tvwAvailableZones"
        Me.tvwAvailableZones.NodeControls.Add(Me.NodeIcon1)
        Me.tvwAvailableZones.NodeControls.Add(Me.NodeTextBox1)
        Me.tvwAvailableZones.SelectedNode = Nothing
        Me.tvwAvailableZones.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwAvailableZones.Size = New System.Drawing.Size(465, 283)
        Me.tvwAvailableZones.TabIndex = 0
        Me.tvwAvailableZones.Text = "TreeViewAdv1"
        '
        'NodeIcon1
        '
        Me.NodeIcon1.DataPropertyName = "Image"
        Me.NodeIcon1.LeftMargin = 1
        Me.NodeIcon1.ParentColumn = Me.TreeColumn2
        '
        'NodeTextBox1
        '
        Me.NodeTextBox1.DataPropertyName = "Text"
        Me.NodeTextBox1.EditEnabled = False
        Me.NodeTextBox1.IncrementalSearchEnabled = True
        Me.NodeTextBox1.LeftMargin = 3
        Me.NodeTextBox1.ParentColumn = Me.TreeColumn2
        '
        'lblFile
        '
        Me.lblFile.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFile.AutoSize = True
        Me.lblFile.Location = New System.Drawing.Point(3, 6)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(57, 17)
        Me.lblFile.TabIndex = 4
        Me.lblFile.Text = "Filepath:"
        '
        'txtFilePath
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.txtFilePath, 2)
        Me.txtFilePath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFilePath.Location = New System.Drawing.Point(66, 3)
        Me.txtFilePath.Name = "txtFilePath"
        Me.txtFilePath.ReadOnly = True
        Me.txtFilePath.Size = New System.Drawing.Size(774, 24)
        Me.txtFilePath.TabIndex = 5
        '
        'btnOpenFileDialog
        '
        Me.btnOpenFileDialog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnOpenFileDialog.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOpenFileDialog.Location = New System.Drawing.Point(846, 3)
        Me.btnOpenFileDialog.Name = "btnOpenFileDialog"
        Me.btnOpenFileDialog.Size = New System.Drawing.Size(94, 24)
        Me.btnOpenFileDialog.TabIndex = 6
        Me.btnOpenFileDialog.Text = "..."
        Me.btnOpenFileDialog.UseVisualStyleBackColor = True
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.TableLayoutPanel3.SetColumnSpan(Me.lblProgress, 2)
        Me.lblProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProgress.Location = New System.Drawing.Point(3, 607)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(949, 20)
        Me.lblProgress.TabIndex = 20
        Me.lblProgress.Text = "Progress Update"
        Me.lblProgress.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 500)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(471, 104)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Inputs"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 7
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblMet, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblExtwork, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.txtMetRate, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtExtWork, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAirSpeed, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtCloUpper, 5, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblUpper, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblClothing, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.txtAirVelUpper, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblLower, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtCloLower, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.txtAirVelLower, 4, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 20)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(465, 81)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'GroupBox2
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.GroupBox2, 2)
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(949, 59)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "TSD File"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblFile, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.txtFilePath, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnOpenFileDialog, 3, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 20)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(943, 36)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.ProgressBar1, 0, 6)
        Me.TableLayoutPanel3.Controls.Add(Me.lblProgress, 0, 5)
        Me.TableLayoutPanel3.Controls.Add(Me.GroupBox2, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.GroupBox1, 0, 4)
        Me.TableLayoutPanel3.Controls.Add(Me.btnCalculate, 1, 7)
        Me.TableLayoutPanel3.Controls.Add(Me.gbxUsedZones, 1, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.gbxAvailableZones, 0, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.GroupBox3, 1, 4)
        Me.TableLayoutPanel3.Controls.Add(Me.btnCancel, 0, 7)
        Me.TableLayoutPanel3.Controls.Add(Me.GroupBox4, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.GroupBox5, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.gbxPmvIncrement, 1, 1)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 8
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(955, 687)
        Me.TableLayoutPanel3.TabIndex = 22
        '
        'btnCalculate
        '
        Me.btnCalculate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCalculate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCalculate.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCalculate.Location = New System.Drawing.Point(480, 660)
        Me.btnCalculate.Name = "btnCalculate"
        Me.btnCalculate.Size = New System.Drawing.Size(472, 24)
        Me.btnCalculate.TabIndex = 2
        Me.btnCalculate.Text = "Calculate"
        Me.btnCalculate.UseVisualStyleBackColor = True
        '
        'gbxUsedZones
        '
        Me.gbxUsedZones.Controls.Add(Me.tvwReportZones)
        Me.gbxUsedZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxUsedZones.Location = New System.Drawing.Point(480, 188)
        Me.gbxUsedZones.Name = "gbxUsedZones"
        Me.gbxUsedZones.Size = New System.Drawing.Size(472, 306)
        Me.gbxUsedZones.TabIndex = 11
        Me.gbxUsedZones.TabStop = False
        Me.gbxUsedZones.Text = "Zones to be Used in the Report"
        '
        'tvwReportZones
        '
        Me.tvwReportZones.AllowDrop = True
        Me.tvwReportZones.BackColor = System.Drawing.SystemColors.Window
        Me.tvwReportZones.Columns.Add(Me.TreeColumn1)
        Me.tvwReportZones.DefaultToolTipProvider = Nothing
        Me.tvwReportZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwReportZones.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwReportZones.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwReportZones.Location = New System.Drawing.Point(3, 20)
        Me.tvwReportZones.Model = Nothing
        Me.tvwReportZones.Name = "tvwReportZones"
        Me.tvwReportZones.NodeControls.Add(Me.NodeIcon2)
        Me.tvwReportZones.NodeControls.Add(Me.NodeTextBox2)
        Me.tvwReportZones.SelectedNode = Nothing
        Me.tvwReportZones.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwReportZones.Size = New System.Drawing.Size(466, 283)
        Me.tvwReportZones.TabIndex = 0
        Me.tvwReportZones.Text = "TreeViewAdv1"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TableLayoutPanel4)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(480, 500)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(472, 104)
        Me.GroupBox3.TabIndex = 23
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Outputs"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.cbxOutputHourly, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.cbxOutputGraphs, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.btnSaveSettings, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.btnDefaults, 1, 2)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 20)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 4
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(466, 81)
        Me.TableLayoutPanel4.TabIndex = 0
        '
        'cbxOutputHourly
        '
        Me.cbxOutputHourly.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbxOutputHourly.AutoSize = True
        Me.cbxOutputHourly.Checked = True
        Me.cbxOutputHourly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxOutputHourly.Location = New System.Drawing.Point(3, 24)
        Me.cbxOutputHourly.Name = "cbxOutputHourly"
        Me.cbxOutputHourly.Size = New System.Drawing.Size(223, 21)
        Me.cbxOutputHourly.TabIndex = 0
        Me.cbxOutputHourly.Text = "Output hourly PMV and PPD values"
        Me.cbxOutputHourly.UseVisualStyleBackColor = True
        '
        'cbxOutputGraphs
        '
        Me.cbxOutputGraphs.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbxOutputGraphs.AutoSize = True
        Me.cbxOutputGraphs.Location = New System.Drawing.Point(3, 54)
        Me.cbxOutputGraphs.Name = "cbxOutputGraphs"
        Me.cbxOutputGraphs.Size = New System.Drawing.Size(110, 21)
        Me.cbxOutputGraphs.TabIndex = 1
        Me.cbxOutputGraphs.Text = "Output Graphs"
        Me.cbxOutputGraphs.UseVisualStyleBackColor = True
        '
        'btnSaveSettings
        '
        Me.btnSaveSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSaveSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSaveSettings.Location = New System.Drawing.Point(236, 23)
        Me.btnSaveSettings.Name = "btnSaveSettings"
        Me.btnSaveSettings.Size = New System.Drawing.Size(227, 24)
        Me.btnSaveSettings.TabIndex = 7
        Me.btnSaveSettings.Text = "Save Input and Output Settings"
        Me.btnSaveSettings.UseVisualStyleBackColor = True
        '
        'btnDefaults
        '
        Me.btnDefaults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnDefaults.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDefaults.Location = New System.Drawing.Point(236, 53)
        Me.btnDefaults.Name = "btnDefaults"
        Me.btnDefaults.Size = New System.Drawing.Size(227, 24)
        Me.btnDefaults.TabIndex = 8
        Me.btnDefaults.Text = "Reset Inputs And Outputs to Defaults"
        Me.btnDefaults.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Enabled = False
        Me.btnCancel.Location = New System.Drawing.Point(3, 660)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(471, 24)
        Me.btnCancel.TabIndex = 24
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.GroupBox4, 2)
        Me.GroupBox4.Controls.Add(Me.txtFilter)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Location = New System.Drawing.Point(3, 128)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(949, 54)
        Me.GroupBox4.TabIndex = 25
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Filter Zones"
        '
        'txtFilter
        '
        Me.txtFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFilter.Enabled = False
        Me.txtFilter.Location = New System.Drawing.Point(3, 20)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(943, 24)
        Me.txtFilter.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.TableLayoutPanel5)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.Location = New System.Drawing.Point(3, 68)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(471, 54)
        Me.GroupBox5.TabIndex = 26
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Time Period"
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 7
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.lblStartDay, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.lblEndDay, 4, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.txtStartDay, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.TxtEndDay, 5, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 20)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(465, 31)
        Me.TableLayoutPanel5.TabIndex = 0
        '
        'lblStartDay
        '
        Me.lblStartDay.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblStartDay.AutoSize = True
        Me.lblStartDay.Location = New System.Drawing.Point(39, 7)
        Me.lblStartDay.Name = "lblStartDay"
        Me.lblStartDay.Size = New System.Drawing.Size(65, 17)
        Me.lblStartDay.TabIndex = 0
        Me.lblStartDay.Text = "Start Day:"
        '
        'lblEndDay
        '
        Me.lblEndDay.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblEndDay.AutoSize = True
        Me.lblEndDay.Location = New System.Drawing.Point(271, 7)
        Me.lblEndDay.Name = "lblEndDay"
        Me.lblEndDay.Size = New System.Drawing.Size(58, 17)
        Me.lblEndDay.TabIndex = 1
        Me.lblEndDay.Text = "End Day:"
        '
        'txtStartDay
        '
        Me.txtStartDay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtStartDay.Enabled = False
        Me.txtStartDay.Location = New System.Drawing.Point(119, 3)
        Me.txtStartDay.Name = "txtStartDay"
        Me.txtStartDay.Size = New System.Drawing.Size(74, 24)
        Me.txtStartDay.TabIndex = 2
        '
        'TxtEndDay
        '
        Me.TxtEndDay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TxtEndDay.Enabled = False
        Me.TxtEndDay.Location = New System.Drawing.Point(351, 3)
        Me.TxtEndDay.Name = "TxtEndDay"
        Me.TxtEndDay.Size = New System.Drawing.Size(74, 24)
        Me.TxtEndDay.TabIndex = 3
        '
        'gbxPmvIncrement
        '
        Me.gbxPmvIncrement.Controls.Add(Me.TableLayoutPanel6)
        Me.gbxPmvIncrement.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxPmvIncrement.Location = New System.Drawing.Point(480, 68)
        Me.gbxPmvIncrement.Name = "gbxPmvIncrement"
        Me.gbxPmvIncrement.Size = New System.Drawing.Size(472, 54)
        Me.gbxPmvIncrement.TabIndex = 27
        Me.gbxPmvIncrement.TabStop = False
        Me.gbxPmvIncrement.Text = "Size of Reported PMV Intervals"
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 5
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 160.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 160.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.radPoint5, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.radPoint25, 3, 0)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(3, 20)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(466, 31)
        Me.TableLayoutPanel6.TabIndex = 0
        '
        'radPoint5
        '
        Me.radPoint5.AutoSize = True
        Me.radPoint5.Location = New System.Drawing.Point(39, 3)
        Me.radPoint5.Name = "radPoint5"
        Me.radPoint5.Size = New System.Drawing.Size(44, 21)
        Me.radPoint5.TabIndex = 0
        Me.radPoint5.TabStop = True
        Me.radPoint5.Text = "0.5"
        Me.radPoint5.UseVisualStyleBackColor = True
        '
        'radPoint25
        '
        Me.radPoint25.AutoSize = True
        Me.radPoint25.Location = New System.Drawing.Point(272, 3)
        Me.radPoint25.Name = "radPoint25"
        Me.radPoint25.Size = New System.Drawing.Size(51, 21)
        Me.radPoint25.TabIndex = 1
        Me.radPoint25.TabStop = True
        Me.radPoint25.Text = "0.25"
        Me.radPoint25.UseVisualStyleBackColor = True
        '
        'treeViewImages
        '
        Me.treeViewImages.ImageStream = CType(resources.GetObject("treeViewImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.treeViewImages.TransparentColor = System.Drawing.Color.Transparent
        Me.treeViewImages.Images.SetKeyName(0, "TSDDoc")
        Me.treeViewImages.Images.SetKeyName(1, "Zone")
        Me.treeViewImages.Images.SetKeyName(2, "ZoneGroup")
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(955, 687)
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(971, 725)
        Me.Name = "Form1"
        Me.Text = "PMV and PPD Utility"
        Me.gbxAvailableZones.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.gbxUsedZones.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.gbxPmvIncrement.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
