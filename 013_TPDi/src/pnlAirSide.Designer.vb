<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class pnlAirSide
    Inherits TPDi.pnlBase

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlAirSide))
        Me.tvaDBIndoorUnits = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcManu = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCatalog = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCode = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCoolCap = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCoolInput = New EDSL.Controls.Tree.TreeColumn()
        Me.tcHeatCap = New EDSL.Controls.Tree.TreeColumn()
        Me.tcHeatInput = New EDSL.Controls.Tree.TreeColumn()
        Me.tcImage = New EDSL.Controls.Tree.TreeColumn()
        Me.nManuLogo = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nManu = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCatalog = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCode = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCoolCap = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCoolInput = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nHeatCap = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nHeatInput = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nImage = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.tlpIndoorUnits = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpFilter = New System.Windows.Forms.TableLayoutPanel()
        Me.chkFilterBySize = New System.Windows.Forms.CheckBox()
        Me.tlpFilterByModel = New System.Windows.Forms.TableLayoutPanel()
        Me.lblFilterByModel = New System.Windows.Forms.Label()
        Me.txtFilterByModel = New System.Windows.Forms.TextBox()
        Me.tlpFilterByCatalog = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbFilterByCatalog = New System.Windows.Forms.ComboBox()
        Me.lblFilterByCatalog = New System.Windows.Forms.Label()
        Me.tlpFilterByManufacturer = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbFilterByManufacturer = New System.Windows.Forms.ComboBox()
        Me.lblFilterByManufacturer = New System.Windows.Forms.Label()
        Me.chkFilterByCompat = New System.Windows.Forms.CheckBox()
        Me.grpIndoorUnits = New System.Windows.Forms.GroupBox()
        Me.grpSystemComponents = New System.Windows.Forms.GroupBox()
        Me.tcName = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCompCoolCap = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCompHeatCap = New EDSL.Controls.Tree.TreeColumn()
        Me.tcAppliedUnit = New EDSL.Controls.Tree.TreeColumn()
        Me.nIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCompCoolCap = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCompHeatCap = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nAppliedUnit = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.cmsOutdoorUnits = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiDeapply = New System.Windows.Forms.ToolStripMenuItem()
        Me.imgTreeIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.scMain = New System.Windows.Forms.SplitContainer()
        Me.tvaSystemComponents = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tlpSystemComponents = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpIndoorUnits.SuspendLayout()
        Me.tlpFilter.SuspendLayout()
        Me.tlpFilterByModel.SuspendLayout()
        Me.tlpFilterByCatalog.SuspendLayout()
        Me.tlpFilterByManufacturer.SuspendLayout()
        Me.grpIndoorUnits.SuspendLayout()
        Me.grpSystemComponents.SuspendLayout()
        Me.cmsOutdoorUnits.SuspendLayout()
        Me.scMain.Panel1.SuspendLayout()
        Me.scMain.Panel2.SuspendLayout()
        Me.scMain.SuspendLayout()
        Me.tlpSystemComponents.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvaDBIndoorUnits
        '
        Me.tvaDBIndoorUnits.BackColor = System.Drawing.SystemColors.Window
        Me.tvaDBIndoorUnits.Columns.Add(Me.tcManu)
        Me.tvaDBIndoorUnits.Columns.Add(Me.tcCatalog)
        Me.tvaDBIndoorUnits.Columns.Add(Me.tcCode)
        Me.tvaDBIndoorUnits.Columns.Add(Me.tcCoolCap)
        Me.tvaDBIndoorUnits.Columns.Add(Me.tcCoolInput)
        Me.tvaDBIndoorUnits.Columns.Add(Me.tcHeatCap)
        Me.tvaDBIndoorUnits.Columns.Add(Me.tcHeatInput)
        Me.tvaDBIndoorUnits.Columns.Add(Me.tcImage)
        Me.tvaDBIndoorUnits.DefaultToolTipProvider = Nothing
        Me.tvaDBIndoorUnits.DisplayDraggingNodes = True
        Me.tvaDBIndoorUnits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaDBIndoorUnits.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaDBIndoorUnits.FullRowSelect = True
        Me.tvaDBIndoorUnits.HighlightDropPosition = False
        Me.tvaDBIndoorUnits.LineColor = System.Drawing.SystemColors.Control
        Me.tvaDBIndoorUnits.Location = New System.Drawing.Point(3, 79)
        Me.tvaDBIndoorUnits.Model = Nothing
        Me.tvaDBIndoorUnits.Name = "tvaDBIndoorUnits"
        Me.tvaDBIndoorUnits.NodeControls.Add(Me.nManuLogo)
        Me.tvaDBIndoorUnits.NodeControls.Add(Me.nManu)
        Me.tvaDBIndoorUnits.NodeControls.Add(Me.nCatalog)
        Me.tvaDBIndoorUnits.NodeControls.Add(Me.nCode)
        Me.tvaDBIndoorUnits.NodeControls.Add(Me.nCoolCap)
        Me.tvaDBIndoorUnits.NodeControls.Add(Me.nCoolInput)
        Me.tvaDBIndoorUnits.NodeControls.Add(Me.nHeatCap)
        Me.tvaDBIndoorUnits.NodeControls.Add(Me.nHeatInput)
        Me.tvaDBIndoorUnits.NodeControls.Add(Me.nImage)
        Me.tvaDBIndoorUnits.RowHeight = 32
        Me.tvaDBIndoorUnits.SelectedNode = Nothing
        Me.tvaDBIndoorUnits.ShowLines = False
        Me.tvaDBIndoorUnits.ShowNodeToolTips = True
        Me.tvaDBIndoorUnits.ShowPlusMinus = False
        Me.tvaDBIndoorUnits.Size = New System.Drawing.Size(580, 456)
        Me.tvaDBIndoorUnits.TabIndex = 0
        Me.tvaDBIndoorUnits.UseColumns = True
        '
        'tcManu
        '
        Me.tcManu.Header = "Manufacturer"
        Me.tcManu.Sortable = True
        Me.tcManu.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcManu.TooltipText = "Manufacturer"
        Me.tcManu.Width = 150
        '
        'tcCatalog
        '
        Me.tcCatalog.Header = "Catalog"
        Me.tcCatalog.Sortable = True
        Me.tcCatalog.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCatalog.TooltipText = "Catalog"
        Me.tcCatalog.Width = 100
        '
        'tcCode
        '
        Me.tcCode.Header = "Model"
        Me.tcCode.Sortable = True
        Me.tcCode.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCode.TooltipText = "Model"
        Me.tcCode.Width = 100
        '
        'tcCoolCap
        '
        Me.tcCoolCap.Header = "Cooling Capacity"
        Me.tcCoolCap.Sortable = True
        Me.tcCoolCap.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCoolCap.TooltipText = "Cooling Capacity"
        '
        'tcCoolInput
        '
        Me.tcCoolInput.Header = "Cooling Power Input"
        Me.tcCoolInput.Sortable = True
        Me.tcCoolInput.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCoolInput.TooltipText = "Cooling Power Input"
        '
        'tcHeatCap
        '
        Me.tcHeatCap.Header = "Heating Capacity"
        Me.tcHeatCap.Sortable = True
        Me.tcHeatCap.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHeatCap.TooltipText = "Heating Capacity"
        '
        'tcHeatInput
        '
        Me.tcHeatInput.Header = "Heating Power Input"
        Me.tcHeatInput.Sortable = True
        Me.tcHeatInput.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHeatInput.TooltipText = "Heating Power Input"
        '
        'tcImage
        '
        Me.tcImage.Header = "Image"
        Me.tcImage.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcImage.TooltipText = "Image"
        '
        'nManuLogo
        '
        Me.nManuLogo.DataPropertyName = "ManufacturerLogo"
        Me.nManuLogo.LeftMargin = 1
        Me.nManuLogo.ParentColumn = Me.tcManu
        Me.nManuLogo.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nManu
        '
        Me.nManu.DataPropertyName = "Manufacturer"
        Me.nManu.EditEnabled = False
        Me.nManu.IncrementalSearchEnabled = True
        Me.nManu.LeftMargin = 3
        Me.nManu.ParentColumn = Me.tcManu
        Me.nManu.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nManu.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nCatalog
        '
        Me.nCatalog.DataPropertyName = "Catalog"
        Me.nCatalog.EditEnabled = False
        Me.nCatalog.IncrementalSearchEnabled = True
        Me.nCatalog.LeftMargin = 3
        Me.nCatalog.ParentColumn = Me.tcCatalog
        Me.nCatalog.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nCatalog.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nCode
        '
        Me.nCode.DataPropertyName = "IndoorUnitName"
        Me.nCode.EditEnabled = False
        Me.nCode.IncrementalSearchEnabled = True
        Me.nCode.LeftMargin = 3
        Me.nCode.ParentColumn = Me.tcCode
        Me.nCode.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nCode.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nCoolCap
        '
        Me.nCoolCap.DataPropertyName = "CoolingCapacity"
        Me.nCoolCap.EditEnabled = False
        Me.nCoolCap.IncrementalSearchEnabled = True
        Me.nCoolCap.LeftMargin = 3
        Me.nCoolCap.ParentColumn = Me.tcCoolCap
        Me.nCoolCap.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nCoolCap.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nCoolInput
        '
        Me.nCoolInput.DataPropertyName = "CoolingInput"
        Me.nCoolInput.EditEnabled = False
        Me.nCoolInput.IncrementalSearchEnabled = True
        Me.nCoolInput.LeftMargin = 3
        Me.nCoolInput.ParentColumn = Me.tcCoolInput
        Me.nCoolInput.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nCoolInput.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nHeatCap
        '
        Me.nHeatCap.DataPropertyName = "HeatingCapacity"
        Me.nHeatCap.EditEnabled = False
        Me.nHeatCap.IncrementalSearchEnabled = True
        Me.nHeatCap.LeftMargin = 3
        Me.nHeatCap.ParentColumn = Me.tcHeatCap
        Me.nHeatCap.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nHeatCap.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nHeatInput
        '
        Me.nHeatInput.DataPropertyName = "HeatingInput"
        Me.nHeatInput.EditEnabled = False
        Me.nHeatInput.IncrementalSearchEnabled = True
        Me.nHeatInput.LeftMargin = 3
        Me.nHeatInput.ParentColumn = Me.tcHeatInput
        Me.nHeatInput.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nHeatInput.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nImage
        '
        Me.nImage.DataPropertyName = "IndoorUnitImage"
        Me.nImage.LeftMargin = 1
        Me.nImage.ParentColumn = Me.tcImage
        Me.nImage.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'tlpIndoorUnits
        '
        Me.tlpIndoorUnits.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpIndoorUnits.ColumnCount = 1
        Me.tlpIndoorUnits.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpIndoorUnits.Controls.Add(Me.tlpFilter, 0, 0)
        Me.tlpIndoorUnits.Controls.Add(Me.tvaDBIndoorUnits, 0, 1)
        Me.tlpIndoorUnits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpIndoorUnits.Location = New System.Drawing.Point(3, 16)
        Me.tlpIndoorUnits.Name = "tlpIndoorUnits"
        Me.tlpIndoorUnits.RowCount = 2
        Me.tlpIndoorUnits.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpIndoorUnits.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpIndoorUnits.Size = New System.Drawing.Size(586, 538)
        Me.tlpIndoorUnits.TabIndex = 0
        '
        'tlpFilter
        '
        Me.tlpFilter.AutoSize = True
        Me.tlpFilter.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpFilter.ColumnCount = 2
        Me.tlpFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpFilter.Controls.Add(Me.chkFilterBySize, 1, 0)
        Me.tlpFilter.Controls.Add(Me.tlpFilterByModel, 0, 2)
        Me.tlpFilter.Controls.Add(Me.tlpFilterByCatalog, 1, 1)
        Me.tlpFilter.Controls.Add(Me.tlpFilterByManufacturer, 0, 1)
        Me.tlpFilter.Controls.Add(Me.chkFilterByCompat, 0, 0)
        Me.tlpFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpFilter.Location = New System.Drawing.Point(0, 0)
        Me.tlpFilter.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpFilter.Name = "tlpFilter"
        Me.tlpFilter.RowCount = 3
        Me.tlpFilter.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpFilter.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpFilter.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpFilter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpFilter.Size = New System.Drawing.Size(586, 76)
        Me.tlpFilter.TabIndex = 2
        '
        'chkFilterBySize
        '
        Me.chkFilterBySize.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkFilterBySize.AutoSize = True
        Me.chkFilterBySize.Checked = True
        Me.chkFilterBySize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFilterBySize.Location = New System.Drawing.Point(296, 3)
        Me.chkFilterBySize.Name = "chkFilterBySize"
        Me.chkFilterBySize.Size = New System.Drawing.Size(287, 17)
        Me.chkFilterBySize.TabIndex = 8
        Me.chkFilterBySize.Text = "Filter by capacity"
        Me.chkFilterBySize.UseVisualStyleBackColor = True
        '
        'tlpFilterByModel
        '
        Me.tlpFilterByModel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpFilterByModel.AutoSize = True
        Me.tlpFilterByModel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpFilterByModel.ColumnCount = 2
        Me.tlpFilter.SetColumnSpan(Me.tlpFilterByModel, 2)
        Me.tlpFilterByModel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpFilterByModel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFilterByModel.Controls.Add(Me.lblFilterByModel, 0, 0)
        Me.tlpFilterByModel.Controls.Add(Me.txtFilterByModel, 1, 0)
        Me.tlpFilterByModel.Location = New System.Drawing.Point(0, 50)
        Me.tlpFilterByModel.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpFilterByModel.Name = "tlpFilterByModel"
        Me.tlpFilterByModel.RowCount = 1
        Me.tlpFilterByModel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFilterByModel.Size = New System.Drawing.Size(586, 26)
        Me.tlpFilterByModel.TabIndex = 7
        '
        'lblFilterByModel
        '
        Me.lblFilterByModel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilterByModel.AutoSize = True
        Me.lblFilterByModel.Location = New System.Drawing.Point(3, 6)
        Me.lblFilterByModel.Name = "lblFilterByModel"
        Me.lblFilterByModel.Size = New System.Drawing.Size(103, 13)
        Me.lblFilterByModel.TabIndex = 4
        Me.lblFilterByModel.Text = "Filter by model name"
        '
        'txtFilterByModel
        '
        Me.txtFilterByModel.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtFilterByModel.Location = New System.Drawing.Point(112, 3)
        Me.txtFilterByModel.Name = "txtFilterByModel"
        Me.txtFilterByModel.Size = New System.Drawing.Size(471, 20)
        Me.txtFilterByModel.TabIndex = 5
        '
        'tlpFilterByCatalog
        '
        Me.tlpFilterByCatalog.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpFilterByCatalog.AutoSize = True
        Me.tlpFilterByCatalog.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpFilterByCatalog.ColumnCount = 2
        Me.tlpFilterByCatalog.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpFilterByCatalog.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFilterByCatalog.Controls.Add(Me.cmbFilterByCatalog, 1, 0)
        Me.tlpFilterByCatalog.Controls.Add(Me.lblFilterByCatalog, 0, 0)
        Me.tlpFilterByCatalog.Location = New System.Drawing.Point(293, 23)
        Me.tlpFilterByCatalog.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpFilterByCatalog.Name = "tlpFilterByCatalog"
        Me.tlpFilterByCatalog.RowCount = 1
        Me.tlpFilterByCatalog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFilterByCatalog.Size = New System.Drawing.Size(293, 27)
        Me.tlpFilterByCatalog.TabIndex = 6
        '
        'cmbFilterByCatalog
        '
        Me.cmbFilterByCatalog.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbFilterByCatalog.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterByCatalog.FormattingEnabled = True
        Me.cmbFilterByCatalog.Location = New System.Drawing.Point(90, 3)
        Me.cmbFilterByCatalog.Name = "cmbFilterByCatalog"
        Me.cmbFilterByCatalog.Size = New System.Drawing.Size(200, 21)
        Me.cmbFilterByCatalog.TabIndex = 4
        '
        'lblFilterByCatalog
        '
        Me.lblFilterByCatalog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilterByCatalog.AutoSize = True
        Me.lblFilterByCatalog.Location = New System.Drawing.Point(3, 7)
        Me.lblFilterByCatalog.Name = "lblFilterByCatalog"
        Me.lblFilterByCatalog.Size = New System.Drawing.Size(81, 13)
        Me.lblFilterByCatalog.TabIndex = 4
        Me.lblFilterByCatalog.Text = "Filter by catalog"
        '
        'tlpFilterByManufacturer
        '
        Me.tlpFilterByManufacturer.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpFilterByManufacturer.AutoSize = True
        Me.tlpFilterByManufacturer.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpFilterByManufacturer.ColumnCount = 2
        Me.tlpFilterByManufacturer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpFilterByManufacturer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFilterByManufacturer.Controls.Add(Me.cmbFilterByManufacturer, 1, 0)
        Me.tlpFilterByManufacturer.Controls.Add(Me.lblFilterByManufacturer, 0, 0)
        Me.tlpFilterByManufacturer.Location = New System.Drawing.Point(0, 23)
        Me.tlpFilterByManufacturer.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpFilterByManufacturer.Name = "tlpFilterByManufacturer"
        Me.tlpFilterByManufacturer.RowCount = 1
        Me.tlpFilterByManufacturer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFilterByManufacturer.Size = New System.Drawing.Size(293, 27)
        Me.tlpFilterByManufacturer.TabIndex = 5
        '
        'cmbFilterByManufacturer
        '
        Me.cmbFilterByManufacturer.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbFilterByManufacturer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterByManufacturer.FormattingEnabled = True
        Me.cmbFilterByManufacturer.Location = New System.Drawing.Point(117, 3)
        Me.cmbFilterByManufacturer.Name = "cmbFilterByManufacturer"
        Me.cmbFilterByManufacturer.Size = New System.Drawing.Size(173, 21)
        Me.cmbFilterByManufacturer.TabIndex = 3
        '
        'lblFilterByManufacturer
        '
        Me.lblFilterByManufacturer.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilterByManufacturer.AutoSize = True
        Me.lblFilterByManufacturer.Location = New System.Drawing.Point(3, 7)
        Me.lblFilterByManufacturer.Name = "lblFilterByManufacturer"
        Me.lblFilterByManufacturer.Size = New System.Drawing.Size(108, 13)
        Me.lblFilterByManufacturer.TabIndex = 4
        Me.lblFilterByManufacturer.Text = "Filter by manufacturer"
        '
        'chkFilterByCompat
        '
        Me.chkFilterByCompat.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkFilterByCompat.AutoSize = True
        Me.chkFilterByCompat.Checked = True
        Me.chkFilterByCompat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFilterByCompat.Location = New System.Drawing.Point(3, 3)
        Me.chkFilterByCompat.Name = "chkFilterByCompat"
        Me.chkFilterByCompat.Size = New System.Drawing.Size(287, 17)
        Me.chkFilterByCompat.TabIndex = 0
        Me.chkFilterByCompat.Text = "Filter by compatibility"
        Me.chkFilterByCompat.UseVisualStyleBackColor = True
        '
        'grpIndoorUnits
        '
        Me.grpIndoorUnits.Controls.Add(Me.tlpIndoorUnits)
        Me.grpIndoorUnits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpIndoorUnits.Location = New System.Drawing.Point(0, 0)
        Me.grpIndoorUnits.Name = "grpIndoorUnits"
        Me.grpIndoorUnits.Size = New System.Drawing.Size(592, 557)
        Me.grpIndoorUnits.TabIndex = 1
        Me.grpIndoorUnits.TabStop = False
        Me.grpIndoorUnits.Text = "Database"
        '
        'grpSystemComponents
        '
        Me.grpSystemComponents.Controls.Add(Me.tlpSystemComponents)
        Me.grpSystemComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpSystemComponents.Location = New System.Drawing.Point(0, 0)
        Me.grpSystemComponents.Name = "grpSystemComponents"
        Me.grpSystemComponents.Size = New System.Drawing.Size(350, 557)
        Me.grpSystemComponents.TabIndex = 0
        Me.grpSystemComponents.TabStop = False
        Me.grpSystemComponents.Text = "System Components"
        '
        'tcName
        '
        Me.tcName.Header = "Name"
        Me.tcName.Sortable = True
        Me.tcName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcName.TooltipText = "Name"
        Me.tcName.Width = 150
        '
        'tcCompCoolCap
        '
        Me.tcCompCoolCap.Header = "CoolingCapacity"
        Me.tcCompCoolCap.Sortable = True
        Me.tcCompCoolCap.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCompCoolCap.TooltipText = "CoolingCapacity"
        '
        'tcCompHeatCap
        '
        Me.tcCompHeatCap.Header = "Heating Capacity"
        Me.tcCompHeatCap.Sortable = True
        Me.tcCompHeatCap.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCompHeatCap.TooltipText = "Heating Capacity"
        '
        'tcAppliedUnit
        '
        Me.tcAppliedUnit.Header = "Applied Unit"
        Me.tcAppliedUnit.Sortable = True
        Me.tcAppliedUnit.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcAppliedUnit.TooltipText = "Applied Unit"
        Me.tcAppliedUnit.Width = 100
        '
        'nIcon
        '
        Me.nIcon.DataPropertyName = "Image"
        Me.nIcon.LeftMargin = 1
        Me.nIcon.ParentColumn = Me.tcName
        '
        'nName
        '
        Me.nName.DataPropertyName = "Name"
        Me.nName.EditEnabled = False
        Me.nName.IncrementalSearchEnabled = True
        Me.nName.LeftMargin = 3
        Me.nName.ParentColumn = Me.tcName
        Me.nName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nName.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nCompCoolCap
        '
        Me.nCompCoolCap.DataPropertyName = "CoolingCapacityString"
        Me.nCompCoolCap.EditEnabled = False
        Me.nCompCoolCap.IncrementalSearchEnabled = True
        Me.nCompCoolCap.LeftMargin = 3
        Me.nCompCoolCap.ParentColumn = Me.tcCompCoolCap
        Me.nCompCoolCap.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nCompCoolCap.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nCompHeatCap
        '
        Me.nCompHeatCap.DataPropertyName = "HeatingCapacityString"
        Me.nCompHeatCap.EditEnabled = False
        Me.nCompHeatCap.IncrementalSearchEnabled = True
        Me.nCompHeatCap.LeftMargin = 3
        Me.nCompHeatCap.ParentColumn = Me.tcCompHeatCap
        Me.nCompHeatCap.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nCompHeatCap.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nAppliedUnit
        '
        Me.nAppliedUnit.DataPropertyName = "AppliedUnit"
        Me.nAppliedUnit.EditEnabled = False
        Me.nAppliedUnit.IncrementalSearchEnabled = True
        Me.nAppliedUnit.LeftMargin = 3
        Me.nAppliedUnit.ParentColumn = Me.tcAppliedUnit
        Me.nAppliedUnit.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nAppliedUnit.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'cmsOutdoorUnits
        '
        Me.cmsOutdoorUnits.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiDeapply})
        Me.cmsOutdoorUnits.Name = "cmsIndoorUnits"
        Me.cmsOutdoorUnits.Size = New System.Drawing.Size(196, 26)
        '
        'cmiDeapply
        '
        Me.cmiDeapply.Name = "cmiDeapply"
        Me.cmiDeapply.Size = New System.Drawing.Size(195, 22)
        Me.cmiDeapply.Text = "Remove unit definition"
        '
        'imgTreeIcons
        '
        Me.imgTreeIcons.ImageStream = CType(resources.GetObject("imgTreeIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgTreeIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.imgTreeIcons.Images.SetKeyName(0, "refrigerantgroup")
        Me.imgTreeIcons.Images.SetKeyName(1, "dxcoilunit")
        Me.imgTreeIcons.Images.SetKeyName(2, "dxcoil")
        Me.imgTreeIcons.Images.SetKeyName(3, "watersourceheatpump")
        Me.imgTreeIcons.Images.SetKeyName(4, "airsourceheatpump")
        Me.imgTreeIcons.Images.SetKeyName(5, "boiler")
        Me.imgTreeIcons.Images.SetKeyName(6, "dhwgroup")
        Me.imgTreeIcons.Images.SetKeyName(7, "plantroom")
        '
        'scMain
        '
        Me.scMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scMain.Location = New System.Drawing.Point(0, 0)
        Me.scMain.Name = "scMain"
        '
        'scMain.Panel1
        '
        Me.scMain.Panel1.Controls.Add(Me.grpSystemComponents)
        Me.scMain.Panel1MinSize = 100
        '
        'scMain.Panel2
        '
        Me.scMain.Panel2.Controls.Add(Me.grpIndoorUnits)
        Me.scMain.Panel2MinSize = 100
        Me.scMain.Size = New System.Drawing.Size(949, 557)
        Me.scMain.SplitterDistance = 350
        Me.scMain.SplitterWidth = 7
        Me.scMain.TabIndex = 5
        '
        'tvaSystemComponents
        '
        Me.tvaSystemComponents.AllowDrop = True
        Me.tvaSystemComponents.BackColor = System.Drawing.SystemColors.Window
        Me.tvaSystemComponents.Columns.Add(Me.tcName)
        Me.tvaSystemComponents.Columns.Add(Me.tcCompCoolCap)
        Me.tvaSystemComponents.Columns.Add(Me.tcCompHeatCap)
        Me.tvaSystemComponents.Columns.Add(Me.tcAppliedUnit)
        Me.tlpSystemComponents.SetColumnSpan(Me.tvaSystemComponents, 2)
        Me.tvaSystemComponents.DefaultToolTipProvider = Nothing
        Me.tvaSystemComponents.DisplayDraggingNodes = True
        Me.tvaSystemComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaSystemComponents.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaSystemComponents.FullRowSelect = True
        Me.tvaSystemComponents.HighlightDropPosition = False
        Me.tvaSystemComponents.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaSystemComponents.Location = New System.Drawing.Point(3, 3)
        Me.tvaSystemComponents.Model = Nothing
        Me.tvaSystemComponents.Name = "tvaSystemComponents"
        Me.tvaSystemComponents.NodeControls.Add(Me.nIcon)
        Me.tvaSystemComponents.NodeControls.Add(Me.nName)
        Me.tvaSystemComponents.NodeControls.Add(Me.nCompCoolCap)
        Me.tvaSystemComponents.NodeControls.Add(Me.nCompHeatCap)
        Me.tvaSystemComponents.NodeControls.Add(Me.nAppliedUnit)
        Me.tvaSystemComponents.SelectedNode = Nothing
        Me.tvaSystemComponents.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaSystemComponents.ShowNodeToolTips = True
        Me.tvaSystemComponents.Size = New System.Drawing.Size(338, 532)
        Me.tvaSystemComponents.TabIndex = 0
        Me.tvaSystemComponents.UseColumns = True
        '
        'tlpSystemComponents
        '
        Me.tlpSystemComponents.ColumnCount = 2
        Me.tlpSystemComponents.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpSystemComponents.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpSystemComponents.Controls.Add(Me.tvaSystemComponents, 0, 0)
        Me.tlpSystemComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpSystemComponents.Location = New System.Drawing.Point(3, 16)
        Me.tlpSystemComponents.Name = "tlpSystemComponents"
        Me.tlpSystemComponents.RowCount = 2
        Me.tlpSystemComponents.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpSystemComponents.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpSystemComponents.Size = New System.Drawing.Size(344, 538)
        Me.tlpSystemComponents.TabIndex = 1
        '
        'pnlAirSide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.scMain)
        Me.Name = "pnlAirSide"
        Me.Size = New System.Drawing.Size(949, 557)
        Me.tlpIndoorUnits.ResumeLayout(False)
        Me.tlpIndoorUnits.PerformLayout()
        Me.tlpFilter.ResumeLayout(False)
        Me.tlpFilter.PerformLayout()
        Me.tlpFilterByModel.ResumeLayout(False)
        Me.tlpFilterByModel.PerformLayout()
        Me.tlpFilterByCatalog.ResumeLayout(False)
        Me.tlpFilterByCatalog.PerformLayout()
        Me.tlpFilterByManufacturer.ResumeLayout(False)
        Me.tlpFilterByManufacturer.PerformLayout()
        Me.grpIndoorUnits.ResumeLayout(False)
        Me.grpSystemComponents.ResumeLayout(False)
        Me.cmsOutdoorUnits.ResumeLayout(False)
        Me.scMain.Panel1.ResumeLayout(False)
        Me.scMain.Panel2.ResumeLayout(False)
        Me.scMain.ResumeLayout(False)
        Me.tlpSystemComponents.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvaDBIndoorUnits As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tlpIndoorUnits As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpIndoorUnits As System.Windows.Forms.GroupBox
    Friend WithEvents grpSystemComponents As System.Windows.Forms.GroupBox
    Friend WithEvents tcManu As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCode As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCoolCap As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCoolInput As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcHeatCap As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcHeatInput As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcImage As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nManu As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nManuLogo As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nCode As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nCoolCap As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nCoolInput As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nHeatCap As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nHeatInput As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nImage As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents tcName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCompCoolCap As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCompHeatCap As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcAppliedUnit As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nCompCoolCap As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nCompHeatCap As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nAppliedUnit As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents cmsOutdoorUnits As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiDeapply As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents nIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents imgTreeIcons As System.Windows.Forms.ImageList
    Friend WithEvents nCatalog As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcCatalog As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tlpFilter As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlpFilterByModel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblFilterByModel As System.Windows.Forms.Label
    Friend WithEvents txtFilterByModel As System.Windows.Forms.TextBox
    Friend WithEvents tlpFilterByCatalog As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmbFilterByCatalog As System.Windows.Forms.ComboBox
    Friend WithEvents lblFilterByCatalog As System.Windows.Forms.Label
    Friend WithEvents tlpFilterByManufacturer As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmbFilterByManufacturer As System.Windows.Forms.ComboBox
    Friend WithEvents lblFilterByManufacturer As System.Windows.Forms.Label
    Friend WithEvents chkFilterByCompat As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilterBySize As System.Windows.Forms.CheckBox
    Friend WithEvents scMain As System.Windows.Forms.SplitContainer
    Friend WithEvents tlpSystemComponents As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tvaSystemComponents As EDSL.Controls.Tree.TreeViewAdv
End Class
