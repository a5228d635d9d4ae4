<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class pnlChilledBeams
    Inherits pnlBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlChilledBeams))
        Me.grpDatabase = New System.Windows.Forms.GroupBox()
        Me.tlpDatabase = New System.Windows.Forms.TableLayoutPanel()
        Me.tvaDatabase = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcManu = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCatalog = New EDSL.Controls.Tree.TreeColumn()
        Me.tcImage = New EDSL.Controls.Tree.TreeColumn()
        Me.tcModel = New EDSL.Controls.Tree.TreeColumn()
        Me.tcDescription = New EDSL.Controls.Tree.TreeColumn()
        Me.tcRadiantProportion = New EDSL.Controls.Tree.TreeColumn()
        Me.tcStatus = New EDSL.Controls.Tree.TreeColumn()
        Me.tcNumber = New EDSL.Controls.Tree.TreeColumn()
        Me.tcLength = New EDSL.Controls.Tree.TreeColumn()
        Me.tcQc = New EDSL.Controls.Tree.TreeColumn()
        Me.tcmc = New EDSL.Controls.Tree.TreeColumn()
        Me.tcdPc = New EDSL.Controls.Tree.TreeColumn()
        Me.tcQh = New EDSL.Controls.Tree.TreeColumn()
        Me.tcmh = New EDSL.Controls.Tree.TreeColumn()
        Me.tcdPh = New EDSL.Controls.Tree.TreeColumn()
        Me.nManuLogo = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nManu = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCatalog = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nChilledBeamModelName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nChilledBeamImage = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nRadiantProportion = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nNumber = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nLength = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nQc = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nmc = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ndPc = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nQh = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nmh = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ndPh = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nDescription = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nStatus = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.tlpFilter = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpFilterByModel = New System.Windows.Forms.TableLayoutPanel()
        Me.lblFilterByModel = New System.Windows.Forms.Label()
        Me.txtFilterByModel = New System.Windows.Forms.TextBox()
        Me.tlpFilterByManufacturer = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbFilterByManufacturer = New System.Windows.Forms.ComboBox()
        Me.lblFilterByManufacturer = New System.Windows.Forms.Label()
        Me.tlpFilterByCatalog = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbFilterByCatalog = New System.Windows.Forms.ComboBox()
        Me.lblFilterByCatalog = New System.Windows.Forms.Label()
        Me.grpChilledBeams = New System.Windows.Forms.GroupBox()
        Me.tvaChilledBeams = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcName = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCoolCap = New EDSL.Controls.Tree.TreeColumn()
        Me.tcRPc = New EDSL.Controls.Tree.TreeColumn()
        Me.tcHeatCap = New EDSL.Controls.Tree.TreeColumn()
        Me.tcRPh = New EDSL.Controls.Tree.TreeColumn()
        Me.tcFreshAirRate = New EDSL.Controls.Tree.TreeColumn()
        Me.tcAppliedUnit = New EDSL.Controls.Tree.TreeColumn()
        Me.nImage = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nChilledBeamName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCoolCap = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nRPc = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nHeatCap = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nRPh = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nFreshAirRate = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nAppliedUnit = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.imgTreeIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.cmsChilledBeams = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiDeapply = New System.Windows.Forms.ToolStripMenuItem()
        Me.scMain = New System.Windows.Forms.SplitContainer()
        Me.grpDatabase.SuspendLayout()
        Me.tlpDatabase.SuspendLayout()
        Me.tlpFilter.SuspendLayout()
        Me.tlpFilterByModel.SuspendLayout()
        Me.tlpFilterByManufacturer.SuspendLayout()
        Me.tlpFilterByCatalog.SuspendLayout()
        Me.grpChilledBeams.SuspendLayout()
        Me.cmsChilledBeams.SuspendLayout()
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
        Me.tvaDatabase.Columns.Add(Me.tcDescription)
        Me.tvaDatabase.Columns.Add(Me.tcRadiantProportion)
        Me.tvaDatabase.Columns.Add(Me.tcStatus)
        Me.tvaDatabase.Columns.Add(Me.tcNumber)
        Me.tvaDatabase.Columns.Add(Me.tcLength)
        Me.tvaDatabase.Columns.Add(Me.tcQc)
        Me.tvaDatabase.Columns.Add(Me.tcmc)
        Me.tvaDatabase.Columns.Add(Me.tcdPc)
        Me.tvaDatabase.Columns.Add(Me.tcQh)
        Me.tvaDatabase.Columns.Add(Me.tcmh)
        Me.tvaDatabase.Columns.Add(Me.tcdPh)
        Me.tvaDatabase.DefaultToolTipProvider = Nothing
        Me.tvaDatabase.DisplayDraggingNodes = True
        Me.tvaDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaDatabase.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaDatabase.FullRowSelect = True
        Me.tvaDatabase.LineColor = System.Drawing.SystemColors.Control
        Me.tvaDatabase.Location = New System.Drawing.Point(3, 56)
        Me.tvaDatabase.Model = Nothing
        Me.tvaDatabase.Name = "tvaDatabase"
        Me.tvaDatabase.NodeControls.Add(Me.nManuLogo)
        Me.tvaDatabase.NodeControls.Add(Me.nManu)
        Me.tvaDatabase.NodeControls.Add(Me.nCatalog)
        Me.tvaDatabase.NodeControls.Add(Me.nChilledBeamModelName)
        Me.tvaDatabase.NodeControls.Add(Me.nChilledBeamImage)
        Me.tvaDatabase.NodeControls.Add(Me.nRadiantProportion)
        Me.tvaDatabase.NodeControls.Add(Me.nNumber)
        Me.tvaDatabase.NodeControls.Add(Me.nLength)
        Me.tvaDatabase.NodeControls.Add(Me.nQc)
        Me.tvaDatabase.NodeControls.Add(Me.nmc)
        Me.tvaDatabase.NodeControls.Add(Me.ndPc)
        Me.tvaDatabase.NodeControls.Add(Me.nQh)
        Me.tvaDatabase.NodeControls.Add(Me.nmh)
        Me.tvaDatabase.NodeControls.Add(Me.ndPh)
        Me.tvaDatabase.NodeControls.Add(Me.nDescription)
        Me.tvaDatabase.NodeControls.Add(Me.nStatus)
        Me.tvaDatabase.RowHeight = 40
        Me.tvaDatabase.SelectedNode = Nothing
        Me.tvaDatabase.ShowLines = False
        Me.tvaDatabase.ShowNodeToolTips = True
        Me.tvaDatabase.ShowPlusMinus = False
        Me.tvaDatabase.Size = New System.Drawing.Size(676, 619)
        Me.tvaDatabase.TabIndex = 0
        Me.tvaDatabase.UseColumns = True
        '
        'tcManu
        '
        Me.tcManu.Header = "Manufacturer"
        Me.tcManu.Sortable = True
        Me.tcManu.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcManu.TooltipText = "Manufacturer"
        Me.tcManu.Width = 170
        '
        'tcCatalog
        '
        Me.tcCatalog.Header = "Catalog"
        Me.tcCatalog.Sortable = True
        Me.tcCatalog.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCatalog.TooltipText = "Catalog"
        Me.tcCatalog.Width = 70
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
        'tcDescription
        '
        Me.tcDescription.Header = "Description"
        Me.tcDescription.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDescription.TooltipText = Nothing
        '
        'tcRadiantProportion
        '
        Me.tcRadiantProportion.Header = "RP"
        Me.tcRadiantProportion.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcRadiantProportion.TooltipText = Nothing
        '
        'tcStatus
        '
        Me.tcStatus.Header = "Status"
        Me.tcStatus.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcStatus.TooltipText = Nothing
        '
        'tcNumber
        '
        Me.tcNumber.Header = "Number"
        Me.tcNumber.Sortable = True
        Me.tcNumber.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcNumber.TooltipText = "Number"
        '
        'tcLength
        '
        Me.tcLength.Header = "Length"
        Me.tcLength.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcLength.TooltipText = "Length"
        '
        'tcQc
        '
        Me.tcQc.Header = "Qc"
        Me.tcQc.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcQc.TooltipText = "Qc"
        '
        'tcmc
        '
        Me.tcmc.Header = "mc"
        Me.tcmc.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcmc.TooltipText = "mc"
        '
        'tcdPc
        '
        Me.tcdPc.Header = "dPc"
        Me.tcdPc.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcdPc.TooltipText = "dPc"
        '
        'tcQh
        '
        Me.tcQh.Header = "Qh"
        Me.tcQh.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcQh.TooltipText = "Qh"
        '
        'tcmh
        '
        Me.tcmh.Header = "mh"
        Me.tcmh.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcmh.TooltipText = "mh"
        '
        'tcdPh
        '
        Me.tcdPh.Header = "dPh"
        Me.tcdPh.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcdPh.TooltipText = "dPh"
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
        'nChilledBeamModelName
        '
        Me.nChilledBeamModelName.DataPropertyName = "Name"
        Me.nChilledBeamModelName.EditEnabled = False
        Me.nChilledBeamModelName.IncrementalSearchEnabled = True
        Me.nChilledBeamModelName.LeftMargin = 3
        Me.nChilledBeamModelName.ParentColumn = Me.tcModel
        Me.nChilledBeamModelName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nChilledBeamModelName.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nChilledBeamImage
        '
        Me.nChilledBeamImage.DataPropertyName = "ChilledBeamImage"
        Me.nChilledBeamImage.LeftMargin = 1
        Me.nChilledBeamImage.ParentColumn = Me.tcImage
        Me.nChilledBeamImage.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nRadiantProportion
        '
        Me.nRadiantProportion.DataPropertyName = "RadiantProportion"
        Me.nRadiantProportion.EditEnabled = False
        Me.nRadiantProportion.IncrementalSearchEnabled = True
        Me.nRadiantProportion.LeftMargin = 3
        Me.nRadiantProportion.ParentColumn = Me.tcRadiantProportion
        '
        'nNumber
        '
        Me.nNumber.DataPropertyName = "Number"
        Me.nNumber.EditEnabled = False
        Me.nNumber.IncrementalSearchEnabled = True
        Me.nNumber.LeftMargin = 3
        Me.nNumber.ParentColumn = Me.tcNumber
        '
        'nLength
        '
        Me.nLength.DataPropertyName = "Length"
        Me.nLength.EditEnabled = False
        Me.nLength.IncrementalSearchEnabled = True
        Me.nLength.LeftMargin = 3
        Me.nLength.ParentColumn = Me.tcLength
        '
        'nQc
        '
        Me.nQc.DataPropertyName = "Qc"
        Me.nQc.EditEnabled = False
        Me.nQc.IncrementalSearchEnabled = True
        Me.nQc.LeftMargin = 3
        Me.nQc.ParentColumn = Me.tcQc
        '
        'nmc
        '
        Me.nmc.DataPropertyName = "mc"
        Me.nmc.EditEnabled = False
        Me.nmc.IncrementalSearchEnabled = True
        Me.nmc.LeftMargin = 3
        Me.nmc.ParentColumn = Me.tcmc
        '
        'ndPc
        '
        Me.ndPc.DataPropertyName = "dPc"
        Me.ndPc.EditEnabled = False
        Me.ndPc.IncrementalSearchEnabled = True
        Me.ndPc.LeftMargin = 3
        Me.ndPc.ParentColumn = Me.tcdPc
        '
        'nQh
        '
        Me.nQh.DataPropertyName = "Qh"
        Me.nQh.EditEnabled = False
        Me.nQh.IncrementalSearchEnabled = True
        Me.nQh.LeftMargin = 3
        Me.nQh.ParentColumn = Me.tcQh
        '
        'nmh
        '
        Me.nmh.DataPropertyName = "mh"
        Me.nmh.EditEnabled = False
        Me.nmh.IncrementalSearchEnabled = True
        Me.nmh.LeftMargin = 3
        Me.nmh.ParentColumn = Me.tcmh
        '
        'ndPh
        '
        Me.ndPh.DataPropertyName = "dPh"
        Me.ndPh.EditEnabled = False
        Me.ndPh.IncrementalSearchEnabled = True
        Me.ndPh.LeftMargin = 3
        Me.ndPh.ParentColumn = Me.tcdPh
        '
        'nDescription
        '
        Me.nDescription.DataPropertyName = "Description"
        Me.nDescription.EditEnabled = False
        Me.nDescription.IncrementalSearchEnabled = True
        Me.nDescription.LeftMargin = 3
        Me.nDescription.ParentColumn = Me.tcDescription
        '
        'nStatus
        '
        Me.nStatus.DataPropertyName = "Status"
        Me.nStatus.EditEnabled = False
        Me.nStatus.IncrementalSearchEnabled = True
        Me.nStatus.LeftMargin = 3
        Me.nStatus.ParentColumn = Me.tcStatus
        '
        'tlpFilter
        '
        Me.tlpFilter.AutoSize = True
        Me.tlpFilter.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpFilter.ColumnCount = 2
        Me.tlpFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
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
        Me.tlpFilter.Size = New System.Drawing.Size(682, 53)
        Me.tlpFilter.TabIndex = 1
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
        Me.tlpFilterByModel.Location = New System.Drawing.Point(0, 27)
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
        Me.tlpFilterByManufacturer.Location = New System.Drawing.Point(0, 0)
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
        Me.tlpFilterByCatalog.Location = New System.Drawing.Point(341, 0)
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
        'grpChilledBeams
        '
        Me.grpChilledBeams.Controls.Add(Me.tvaChilledBeams)
        Me.grpChilledBeams.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpChilledBeams.Location = New System.Drawing.Point(0, 0)
        Me.grpChilledBeams.Name = "grpChilledBeams"
        Me.grpChilledBeams.Size = New System.Drawing.Size(310, 697)
        Me.grpChilledBeams.TabIndex = 0
        Me.grpChilledBeams.TabStop = False
        Me.grpChilledBeams.Text = "Chilled Beams"
        '
        'tvaChilledBeams
        '
        Me.tvaChilledBeams.AllowDrop = True
        Me.tvaChilledBeams.BackColor = System.Drawing.SystemColors.Window
        Me.tvaChilledBeams.Columns.Add(Me.tcName)
        Me.tvaChilledBeams.Columns.Add(Me.tcCoolCap)
        Me.tvaChilledBeams.Columns.Add(Me.tcRPc)
        Me.tvaChilledBeams.Columns.Add(Me.tcHeatCap)
        Me.tvaChilledBeams.Columns.Add(Me.tcRPh)
        Me.tvaChilledBeams.Columns.Add(Me.tcFreshAirRate)
        Me.tvaChilledBeams.Columns.Add(Me.tcAppliedUnit)
        Me.tvaChilledBeams.DefaultToolTipProvider = Nothing
        Me.tvaChilledBeams.DisplayDraggingNodes = True
        Me.tvaChilledBeams.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaChilledBeams.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaChilledBeams.FullRowSelect = True
        Me.tvaChilledBeams.HighlightDropPosition = False
        Me.tvaChilledBeams.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaChilledBeams.Location = New System.Drawing.Point(3, 16)
        Me.tvaChilledBeams.Model = Nothing
        Me.tvaChilledBeams.Name = "tvaChilledBeams"
        Me.tvaChilledBeams.NodeControls.Add(Me.nImage)
        Me.tvaChilledBeams.NodeControls.Add(Me.nChilledBeamName)
        Me.tvaChilledBeams.NodeControls.Add(Me.nCoolCap)
        Me.tvaChilledBeams.NodeControls.Add(Me.nRPc)
        Me.tvaChilledBeams.NodeControls.Add(Me.nHeatCap)
        Me.tvaChilledBeams.NodeControls.Add(Me.nRPh)
        Me.tvaChilledBeams.NodeControls.Add(Me.nFreshAirRate)
        Me.tvaChilledBeams.NodeControls.Add(Me.nAppliedUnit)
        Me.tvaChilledBeams.SelectedNode = Nothing
        Me.tvaChilledBeams.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaChilledBeams.ShowNodeToolTips = True
        Me.tvaChilledBeams.Size = New System.Drawing.Size(304, 678)
        Me.tvaChilledBeams.TabIndex = 0
        Me.tvaChilledBeams.UseColumns = True
        '
        'tcName
        '
        Me.tcName.Header = "Name"
        Me.tcName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcName.TooltipText = "Name"
        Me.tcName.Width = 125
        '
        'tcCoolCap
        '
        Me.tcCoolCap.Header = "Cooling Capacity"
        Me.tcCoolCap.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCoolCap.TooltipText = "Cooling Capacity"
        Me.tcCoolCap.Width = 45
        '
        'tcRPc
        '
        Me.tcRPc.Header = "RPc"
        Me.tcRPc.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcRPc.TooltipText = Nothing
        Me.tcRPc.Width = 40
        '
        'tcHeatCap
        '
        Me.tcHeatCap.Header = "Heating Capacity"
        Me.tcHeatCap.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHeatCap.TooltipText = "Heating Capacity"
        Me.tcHeatCap.Width = 45
        '
        'tcRPh
        '
        Me.tcRPh.Header = "RPh"
        Me.tcRPh.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcRPh.TooltipText = Nothing
        Me.tcRPh.Width = 40
        '
        'tcFreshAirRate
        '
        Me.tcFreshAirRate.Header = "Fresh Air Rate"
        Me.tcFreshAirRate.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcFreshAirRate.TooltipText = Nothing
        Me.tcFreshAirRate.Width = 45
        '
        'tcAppliedUnit
        '
        Me.tcAppliedUnit.Header = "Applied Unit"
        Me.tcAppliedUnit.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcAppliedUnit.TooltipText = "Applied Unit"
        Me.tcAppliedUnit.Width = 70
        '
        'nImage
        '
        Me.nImage.DataPropertyName = "Image"
        Me.nImage.LeftMargin = 1
        Me.nImage.ParentColumn = Me.tcName
        '
        'nChilledBeamName
        '
        Me.nChilledBeamName.DataPropertyName = "Name"
        Me.nChilledBeamName.EditEnabled = False
        Me.nChilledBeamName.IncrementalSearchEnabled = True
        Me.nChilledBeamName.LeftMargin = 3
        Me.nChilledBeamName.ParentColumn = Me.tcName
        Me.nChilledBeamName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nCoolCap
        '
        Me.nCoolCap.DataPropertyName = "CoolingCapacity"
        Me.nCoolCap.EditEnabled = False
        Me.nCoolCap.IncrementalSearchEnabled = True
        Me.nCoolCap.LeftMargin = 3
        Me.nCoolCap.ParentColumn = Me.tcCoolCap
        '
        'nRPc
        '
        Me.nRPc.DataPropertyName = "RPc"
        Me.nRPc.EditEnabled = False
        Me.nRPc.IncrementalSearchEnabled = True
        Me.nRPc.LeftMargin = 3
        Me.nRPc.ParentColumn = Me.tcRPc
        '
        'nHeatCap
        '
        Me.nHeatCap.DataPropertyName = "HeatingCapacity"
        Me.nHeatCap.EditEnabled = False
        Me.nHeatCap.IncrementalSearchEnabled = True
        Me.nHeatCap.LeftMargin = 3
        Me.nHeatCap.ParentColumn = Me.tcHeatCap
        '
        'nRPh
        '
        Me.nRPh.DataPropertyName = "RPh"
        Me.nRPh.EditEnabled = False
        Me.nRPh.IncrementalSearchEnabled = True
        Me.nRPh.LeftMargin = 3
        Me.nRPh.ParentColumn = Me.tcRPh
        '
        'nFreshAirRate
        '
        Me.nFreshAirRate.DataPropertyName = "FreshAirRate"
        Me.nFreshAirRate.EditEnabled = False
        Me.nFreshAirRate.IncrementalSearchEnabled = True
        Me.nFreshAirRate.LeftMargin = 3
        Me.nFreshAirRate.ParentColumn = Me.tcFreshAirRate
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
        Me.imgTreeIcons.Images.SetKeyName(9, "coolinggroup")
        Me.imgTreeIcons.Images.SetKeyName(10, "heatinggroup")
        Me.imgTreeIcons.Images.SetKeyName(11, "chilledbeam")
        '
        'cmsChilledBeams
        '
        Me.cmsChilledBeams.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiDeapply})
        Me.cmsChilledBeams.Name = "cmsIndoorUnits"
        Me.cmsChilledBeams.Size = New System.Drawing.Size(182, 26)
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
        Me.scMain.Panel1.Controls.Add(Me.grpChilledBeams)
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
        'pnlChilledBeams
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.scMain)
        Me.Name = "pnlChilledBeams"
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
        Me.grpChilledBeams.ResumeLayout(False)
        Me.cmsChilledBeams.ResumeLayout(False)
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
    Friend WithEvents grpChilledBeams As GroupBox
    Friend WithEvents tvaChilledBeams As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents imgTreeIcons As ImageList
    Friend WithEvents tcName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcAppliedUnit As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nImage As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nChilledBeamName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nAppliedUnit As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcManu As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCatalog As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcImage As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcModel As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcNumber As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nManuLogo As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nManu As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nCatalog As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nChilledBeamModelName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nChilledBeamImage As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents cmsChilledBeams As ContextMenuStrip
    Friend WithEvents cmiDeapply As ToolStripMenuItem
    Friend WithEvents scMain As SplitContainer
    Friend WithEvents tcHeatCap As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCoolCap As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nCoolCap As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nHeatCap As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcLength As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcQc As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcmc As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcdPc As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcQh As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcmh As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcdPh As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nNumber As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nLength As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nQc As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nmc As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents ndPc As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nQh As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nmh As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents ndPh As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcDescription As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcStatus As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nDescription As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nStatus As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcFreshAirRate As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nFreshAirRate As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcRadiantProportion As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nRadiantProportion As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcRPc As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcRPh As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nRPc As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nRPh As EDSL.Controls.Tree.NodeControls.NodeTextBox
End Class
