<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlExchangers
    Inherits TPDi.pnlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlExchangers))
        Me.grpDatabase = New System.Windows.Forms.GroupBox()
        Me.tlpDatabase = New System.Windows.Forms.TableLayoutPanel()
        Me.tvaDatabase = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcManu = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCatalog = New EDSL.Controls.Tree.TreeColumn()
        Me.tcImage = New EDSL.Controls.Tree.TreeColumn()
        Me.tcModel = New EDSL.Controls.Tree.TreeColumn()
        Me.tcFlowRate = New EDSL.Controls.Tree.TreeColumn()
        Me.nManuLogo = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nManu = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCatalog = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nExchangerUnitName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nFlowRate = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nExchangerImage = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.tlpFilter = New System.Windows.Forms.TableLayoutPanel()
        Me.chkFilterBySize = New System.Windows.Forms.CheckBox()
        Me.tlpFilterByModel = New System.Windows.Forms.TableLayoutPanel()
        Me.lblFilterByModel = New System.Windows.Forms.Label()
        Me.txtFilterByModel = New System.Windows.Forms.TextBox()
        Me.tlpFilterByManufacturer = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbFilterByManufacturer = New System.Windows.Forms.ComboBox()
        Me.lblFilterByManufacturer = New System.Windows.Forms.Label()
        Me.tlpFilterByCatalog = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbFilterByCatalog = New System.Windows.Forms.ComboBox()
        Me.lblFilterByCatalog = New System.Windows.Forms.Label()
        Me.grpExchangers = New System.Windows.Forms.GroupBox()
        Me.tvaExchangers = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcName = New EDSL.Controls.Tree.TreeColumn()
        Me.tcDesignFlowRate = New EDSL.Controls.Tree.TreeColumn()
        Me.tcAppliedUnit = New EDSL.Controls.Tree.TreeColumn()
        Me.nImage = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nBoilerName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nDesignFlowRate = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nAppliedUnit = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.imgTreeIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.cmsExchangers = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiDeapply = New System.Windows.Forms.ToolStripMenuItem()
        Me.scMain = New System.Windows.Forms.SplitContainer()
        Me.grpDatabase.SuspendLayout()
        Me.tlpDatabase.SuspendLayout()
        Me.tlpFilter.SuspendLayout()
        Me.tlpFilterByModel.SuspendLayout()
        Me.tlpFilterByManufacturer.SuspendLayout()
        Me.tlpFilterByCatalog.SuspendLayout()
        Me.grpExchangers.SuspendLayout()
        Me.cmsExchangers.SuspendLayout()
        Me.scMain.Panel1.SuspendLayout()
        Me.scMain.Panel2.SuspendLayout()
        Me.scMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDatabase
        '
        Me.grpDatabase.Controls.Add(Me.tlpDatabase)
        Me.grpDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpDatabase.Location = New System.Drawing.Point(0, 0)
        Me.grpDatabase.Name = "grpDatabase"
        Me.grpDatabase.Size = New System.Drawing.Size(688, 697)
        Me.grpDatabase.TabIndex = 1
        Me.grpDatabase.TabStop = False
        Me.grpDatabase.Text = "Database"
        '
        'tlpDatabase
        '
        Me.tlpDatabase.ColumnCount = 1
        Me.tlpDatabase.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpDatabase.Controls.Add(Me.tvaDatabase, 0, 1)
        Me.tlpDatabase.Controls.Add(Me.tlpFilter, 0, 0)
        Me.tlpDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpDatabase.Location = New System.Drawing.Point(3, 16)
        Me.tlpDatabase.Name = "tlpDatabase"
        Me.tlpDatabase.RowCount = 2
        Me.tlpDatabase.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDatabase.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpDatabase.Size = New System.Drawing.Size(682, 678)
        Me.tlpDatabase.TabIndex = 0
        '
        'tvaDatabase
        '
        Me.tvaDatabase.BackColor = System.Drawing.SystemColors.Window
        Me.tvaDatabase.Columns.Add(Me.tcManu)
        Me.tvaDatabase.Columns.Add(Me.tcCatalog)
        Me.tvaDatabase.Columns.Add(Me.tcImage)
        Me.tvaDatabase.Columns.Add(Me.tcModel)
        Me.tvaDatabase.Columns.Add(Me.tcFlowRate)
        Me.tvaDatabase.DefaultToolTipProvider = Nothing
        Me.tvaDatabase.DisplayDraggingNodes = True
        Me.tvaDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaDatabase.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaDatabase.FullRowSelect = True
        Me.tvaDatabase.LineColor = System.Drawing.SystemColors.Control
        Me.tvaDatabase.Location = New System.Drawing.Point(3, 79)
        Me.tvaDatabase.Model = Nothing
        Me.tvaDatabase.Name = "tvaDatabase"
        Me.tvaDatabase.NodeControls.Add(Me.nManuLogo)
        Me.tvaDatabase.NodeControls.Add(Me.nManu)
        Me.tvaDatabase.NodeControls.Add(Me.nCatalog)
        Me.tvaDatabase.NodeControls.Add(Me.nExchangerUnitName)
        Me.tvaDatabase.NodeControls.Add(Me.nFlowRate)
        Me.tvaDatabase.NodeControls.Add(Me.nExchangerImage)
        Me.tvaDatabase.RowHeight = 32
        Me.tvaDatabase.SelectedNode = Nothing
        Me.tvaDatabase.ShowLines = False
        Me.tvaDatabase.ShowNodeToolTips = True
        Me.tvaDatabase.ShowPlusMinus = False
        Me.tvaDatabase.Size = New System.Drawing.Size(676, 596)
        Me.tvaDatabase.TabIndex = 0
        Me.tvaDatabase.UseColumns = True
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
        'tcImage
        '
        Me.tcImage.Header = "Image"
        Me.tcImage.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcImage.TooltipText = "Image"
        '
        'tcModel
        '
        Me.tcModel.Header = "Model"
        Me.tcModel.Sortable = True
        Me.tcModel.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcModel.TooltipText = "Model"
        Me.tcModel.Width = 150
        '
        'tcFlowRate
        '
        Me.tcFlowRate.Header = "Design Flow Rate"
        Me.tcFlowRate.Sortable = True
        Me.tcFlowRate.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcFlowRate.TooltipText = "Design Flow Rate"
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
        'nExchangerUnitName
        '
        Me.nExchangerUnitName.DataPropertyName = "ExchangerName"
        Me.nExchangerUnitName.EditEnabled = False
        Me.nExchangerUnitName.IncrementalSearchEnabled = True
        Me.nExchangerUnitName.LeftMargin = 3
        Me.nExchangerUnitName.ParentColumn = Me.tcModel
        Me.nExchangerUnitName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nExchangerUnitName.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nFlowRate
        '
        Me.nFlowRate.DataPropertyName = "DesignFlowRate"
        Me.nFlowRate.EditEnabled = False
        Me.nFlowRate.IncrementalSearchEnabled = True
        Me.nFlowRate.LeftMargin = 3
        Me.nFlowRate.ParentColumn = Me.tcFlowRate
        Me.nFlowRate.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nFlowRate.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nExchangerImage
        '
        Me.nExchangerImage.DataPropertyName = "ExchangerImage"
        Me.nExchangerImage.LeftMargin = 1
        Me.nExchangerImage.ParentColumn = Me.tcImage
        Me.nExchangerImage.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'tlpFilter
        '
        Me.tlpFilter.AutoSize = True
        Me.tlpFilter.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpFilter.ColumnCount = 2
        Me.tlpFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpFilter.Controls.Add(Me.chkFilterBySize, 0, 0)
        Me.tlpFilter.Controls.Add(Me.tlpFilterByModel, 0, 2)
        Me.tlpFilter.Controls.Add(Me.tlpFilterByManufacturer, 0, 1)
        Me.tlpFilter.Controls.Add(Me.tlpFilterByCatalog, 1, 1)
        Me.tlpFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpFilter.Location = New System.Drawing.Point(0, 0)
        Me.tlpFilter.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpFilter.Name = "tlpFilter"
        Me.tlpFilter.RowCount = 3
        Me.tlpFilter.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpFilter.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpFilter.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpFilter.Size = New System.Drawing.Size(682, 76)
        Me.tlpFilter.TabIndex = 1
        '
        'chkFilterBySize
        '
        Me.chkFilterBySize.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkFilterBySize.AutoSize = True
        Me.chkFilterBySize.Location = New System.Drawing.Point(3, 3)
        Me.chkFilterBySize.Name = "chkFilterBySize"
        Me.chkFilterBySize.Size = New System.Drawing.Size(335, 17)
        Me.chkFilterBySize.TabIndex = 9
        Me.chkFilterBySize.Text = "Filter by Design Flow Rate"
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
        Me.tlpFilterByModel.Size = New System.Drawing.Size(682, 26)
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
        Me.txtFilterByModel.Size = New System.Drawing.Size(567, 20)
        Me.txtFilterByModel.TabIndex = 5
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
        Me.tlpFilterByManufacturer.Size = New System.Drawing.Size(341, 27)
        Me.tlpFilterByManufacturer.TabIndex = 5
        '
        'cmbFilterByManufacturer
        '
        Me.cmbFilterByManufacturer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbFilterByManufacturer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterByManufacturer.FormattingEnabled = True
        Me.cmbFilterByManufacturer.Location = New System.Drawing.Point(117, 3)
        Me.cmbFilterByManufacturer.Name = "cmbFilterByManufacturer"
        Me.cmbFilterByManufacturer.Size = New System.Drawing.Size(221, 21)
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
        Me.tlpFilterByCatalog.Location = New System.Drawing.Point(341, 23)
        Me.tlpFilterByCatalog.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpFilterByCatalog.Name = "tlpFilterByCatalog"
        Me.tlpFilterByCatalog.RowCount = 1
        Me.tlpFilterByCatalog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFilterByCatalog.Size = New System.Drawing.Size(341, 27)
        Me.tlpFilterByCatalog.TabIndex = 6
        '
        'cmbFilterByCatalog
        '
        Me.cmbFilterByCatalog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbFilterByCatalog.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterByCatalog.FormattingEnabled = True
        Me.cmbFilterByCatalog.Location = New System.Drawing.Point(90, 3)
        Me.cmbFilterByCatalog.Name = "cmbFilterByCatalog"
        Me.cmbFilterByCatalog.Size = New System.Drawing.Size(248, 21)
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
        'grpExchangers
        '
        Me.grpExchangers.Controls.Add(Me.tvaExchangers)
        Me.grpExchangers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpExchangers.Location = New System.Drawing.Point(0, 0)
        Me.grpExchangers.Name = "grpExchangers"
        Me.grpExchangers.Size = New System.Drawing.Size(310, 697)
        Me.grpExchangers.TabIndex = 0
        Me.grpExchangers.TabStop = False
        Me.grpExchangers.Text = "Recovery Ventilators"
        '
        'tvaExchangers
        '
        Me.tvaExchangers.AllowDrop = True
        Me.tvaExchangers.BackColor = System.Drawing.SystemColors.Window
        Me.tvaExchangers.Columns.Add(Me.tcName)
        Me.tvaExchangers.Columns.Add(Me.tcDesignFlowRate)
        Me.tvaExchangers.Columns.Add(Me.tcAppliedUnit)
        Me.tvaExchangers.DefaultToolTipProvider = Nothing
        Me.tvaExchangers.DisplayDraggingNodes = True
        Me.tvaExchangers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaExchangers.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaExchangers.FullRowSelect = True
        Me.tvaExchangers.HighlightDropPosition = False
        Me.tvaExchangers.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaExchangers.Location = New System.Drawing.Point(3, 16)
        Me.tvaExchangers.Model = Nothing
        Me.tvaExchangers.Name = "tvaExchangers"
        Me.tvaExchangers.NodeControls.Add(Me.nImage)
        Me.tvaExchangers.NodeControls.Add(Me.nBoilerName)
        Me.tvaExchangers.NodeControls.Add(Me.nDesignFlowRate)
        Me.tvaExchangers.NodeControls.Add(Me.nAppliedUnit)
        Me.tvaExchangers.SelectedNode = Nothing
        Me.tvaExchangers.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaExchangers.ShowNodeToolTips = True
        Me.tvaExchangers.Size = New System.Drawing.Size(304, 678)
        Me.tvaExchangers.TabIndex = 0
        Me.tvaExchangers.UseColumns = True
        '
        'tcName
        '
        Me.tcName.Header = "Name"
        Me.tcName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcName.TooltipText = "Name"
        Me.tcName.Width = 150
        '
        'tcDesignFlowRate
        '
        Me.tcDesignFlowRate.Header = "Design Flow Rate"
        Me.tcDesignFlowRate.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDesignFlowRate.TooltipText = "Design Flow Rate"
        '
        'tcAppliedUnit
        '
        Me.tcAppliedUnit.Header = "Applied Unit"
        Me.tcAppliedUnit.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcAppliedUnit.TooltipText = "Applied Unit"
        Me.tcAppliedUnit.Width = 100
        '
        'nImage
        '
        Me.nImage.DataPropertyName = "Image"
        Me.nImage.LeftMargin = 1
        Me.nImage.ParentColumn = Me.tcName
        '
        'nBoilerName
        '
        Me.nBoilerName.DataPropertyName = "Name"
        Me.nBoilerName.EditEnabled = False
        Me.nBoilerName.IncrementalSearchEnabled = True
        Me.nBoilerName.LeftMargin = 3
        Me.nBoilerName.ParentColumn = Me.tcName
        Me.nBoilerName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nDesignFlowRate
        '
        Me.nDesignFlowRate.DataPropertyName = "DesignFlowRate"
        Me.nDesignFlowRate.EditEnabled = False
        Me.nDesignFlowRate.IncrementalSearchEnabled = True
        Me.nDesignFlowRate.LeftMargin = 3
        Me.nDesignFlowRate.ParentColumn = Me.tcDesignFlowRate
        Me.nDesignFlowRate.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nAppliedUnit
        '
        Me.nAppliedUnit.DataPropertyName = "AppliedUnit"
        Me.nAppliedUnit.EditEnabled = False
        Me.nAppliedUnit.IncrementalSearchEnabled = True
        Me.nAppliedUnit.LeftMargin = 3
        Me.nAppliedUnit.ParentColumn = Me.tcAppliedUnit
        Me.nAppliedUnit.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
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
        Me.imgTreeIcons.Images.SetKeyName(8, "exchanger")
        '
        'cmsExchangers
        '
        Me.cmsExchangers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiDeapply})
        Me.cmsExchangers.Name = "cmsIndoorUnits"
        Me.cmsExchangers.Size = New System.Drawing.Size(182, 26)
        '
        'cmiDeapply
        '
        Me.cmiDeapply.Name = "cmiDeapply"
        Me.cmiDeapply.Size = New System.Drawing.Size(181, 22)
        Me.cmiDeapply.Text = "Remove unit definition"
        '
        'scMain
        '
        Me.scMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scMain.Location = New System.Drawing.Point(0, 0)
        Me.scMain.Name = "scMain"
        '
        'scMain.Panel1
        '
        Me.scMain.Panel1.Controls.Add(Me.grpExchangers)
        Me.scMain.Panel1MinSize = 100
        '
        'scMain.Panel2
        '
        Me.scMain.Panel2.Controls.Add(Me.grpDatabase)
        Me.scMain.Panel2MinSize = 100
        Me.scMain.Size = New System.Drawing.Size(1005, 697)
        Me.scMain.SplitterDistance = 310
        Me.scMain.SplitterWidth = 7
        Me.scMain.TabIndex = 5
        '
        'pnlExchangers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.scMain)
        Me.Name = "pnlExchangers"
        Me.Size = New System.Drawing.Size(1005, 697)
        Me.grpDatabase.ResumeLayout(False)
        Me.tlpDatabase.ResumeLayout(False)
        Me.tlpDatabase.PerformLayout()
        Me.tlpFilter.ResumeLayout(False)
        Me.tlpFilter.PerformLayout()
        Me.tlpFilterByModel.ResumeLayout(False)
        Me.tlpFilterByModel.PerformLayout()
        Me.tlpFilterByManufacturer.ResumeLayout(False)
        Me.tlpFilterByManufacturer.PerformLayout()
        Me.tlpFilterByCatalog.ResumeLayout(False)
        Me.tlpFilterByCatalog.PerformLayout()
        Me.grpExchangers.ResumeLayout(False)
        Me.cmsExchangers.ResumeLayout(False)
        Me.scMain.Panel1.ResumeLayout(False)
        Me.scMain.Panel2.ResumeLayout(False)
        Me.scMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpDatabase As GroupBox
    Friend WithEvents tlpDatabase As TableLayoutPanel
    Friend WithEvents tvaDatabase As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tlpFilter As TableLayoutPanel
    Friend WithEvents tlpFilterByModel As TableLayoutPanel
    Friend WithEvents lblFilterByModel As Label
    Friend WithEvents txtFilterByModel As TextBox
    Friend WithEvents tlpFilterByCatalog As TableLayoutPanel
    Friend WithEvents cmbFilterByCatalog As ComboBox
    Friend WithEvents lblFilterByCatalog As Label
    Friend WithEvents tlpFilterByManufacturer As TableLayoutPanel
    Friend WithEvents cmbFilterByManufacturer As ComboBox
    Friend WithEvents lblFilterByManufacturer As Label
    Friend WithEvents grpExchangers As GroupBox
    Friend WithEvents tvaExchangers As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents imgTreeIcons As ImageList
    Friend WithEvents tcName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcDesignFlowRate As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcAppliedUnit As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nImage As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nBoilerName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nDesignFlowRate As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nAppliedUnit As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcManu As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCatalog As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcImage As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcModel As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcFlowRate As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nManuLogo As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nManu As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nCatalog As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nExchangerUnitName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nFlowRate As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nExchangerImage As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents cmsExchangers As ContextMenuStrip
    Friend WithEvents cmiDeapply As ToolStripMenuItem
    Friend WithEvents chkFilterBySize As CheckBox
    Friend WithEvents scMain As SplitContainer
End Class
