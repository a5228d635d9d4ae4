<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class pnlPlantSide
    Inherits TPDi.pnlBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlPlantSide))
        Me.grpPlantComponents = New System.Windows.Forms.GroupBox()
        Me.tvaPlantComponents = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcName = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCompCoolCap = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCompHeatCap = New EDSL.Controls.Tree.TreeColumn()
        Me.tcMethod = New EDSL.Controls.Tree.TreeColumn()
        Me.tcIndoorUnits = New EDSL.Controls.Tree.TreeColumn()
        Me.tcAppliedUnit = New EDSL.Controls.Tree.TreeColumn()
        Me.nIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCompCoolCap = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCompHeatCap = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nAppliedUnit = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nMethod = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nAttachedUnits = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.grpOutdoorUnits = New System.Windows.Forms.GroupBox()
        Me.tlpOutdoorUnits = New System.Windows.Forms.TableLayoutPanel()
        Me.tvaDBOutdoorUnits = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcManu = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCatalog = New EDSL.Controls.Tree.TreeColumn()
        Me.tcImage = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCode = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCoolCap = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCoolInput = New EDSL.Controls.Tree.TreeColumn()
        Me.tcHeatCap = New EDSL.Controls.Tree.TreeColumn()
        Me.tcHeatInput = New EDSL.Controls.Tree.TreeColumn()
        Me.tcMaxUnits = New EDSL.Controls.Tree.TreeColumn()
        Me.tcUnitType = New EDSL.Controls.Tree.TreeColumn()
        Me.tcOpMeth = New EDSL.Controls.Tree.TreeColumn()
        Me.nManuLogo = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nManu = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCatalog = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nOUName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCoolCap = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCoolInput = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nHeatCap = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nHeatInput = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nImage = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nMaxUnits = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nUnitType = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nOUMethod = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.tlpFilter = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpFilterByModel = New System.Windows.Forms.TableLayoutPanel()
        Me.lblFilterByModel = New System.Windows.Forms.Label()
        Me.txtFilterByModel = New System.Windows.Forms.TextBox()
        Me.chkFilterByType = New System.Windows.Forms.CheckBox()
        Me.tlpFilterByManufacturer = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbFilterByManufacturer = New System.Windows.Forms.ComboBox()
        Me.lblFilterByManufacturer = New System.Windows.Forms.Label()
        Me.chkFilterByMethod = New System.Windows.Forms.CheckBox()
        Me.tlpFilterByCatalog = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbFilterByCatalog = New System.Windows.Forms.ComboBox()
        Me.lblFilterByCatalog = New System.Windows.Forms.Label()
        Me.chkFilterBySize = New System.Windows.Forms.CheckBox()
        Me.chkFilterByMaxUnits = New System.Windows.Forms.CheckBox()
        Me.cmsOutdoorUnits = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiDeapply = New System.Windows.Forms.ToolStripMenuItem()
        Me.imgTreeIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.scMain = New System.Windows.Forms.SplitContainer()
        Me.grpPlantComponents.SuspendLayout
        Me.grpOutdoorUnits.SuspendLayout
        Me.tlpOutdoorUnits.SuspendLayout
        Me.tlpFilter.SuspendLayout
        Me.tlpFilterByModel.SuspendLayout
        Me.tlpFilterByManufacturer.SuspendLayout
        Me.tlpFilterByCatalog.SuspendLayout
        Me.cmsOutdoorUnits.SuspendLayout
        Me.scMain.Panel1.SuspendLayout
        Me.scMain.Panel2.SuspendLayout
        Me.scMain.SuspendLayout
        Me.SuspendLayout
        '
        'grpPlantComponents
        '
        Me.grpPlantComponents.Controls.Add(Me.tvaPlantComponents)
        Me.grpPlantComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpPlantComponents.Location = New System.Drawing.Point(0, 0)
        Me.grpPlantComponents.Name = "grpPlantComponents"
        Me.grpPlantComponents.Size = New System.Drawing.Size(450, 618)
        Me.grpPlantComponents.TabIndex = 0
        Me.grpPlantComponents.TabStop = false
        Me.grpPlantComponents.Text = "Plant Components"
        '
        'tvaPlantComponents
        '
        Me.tvaPlantComponents.AllowDrop = true
        Me.tvaPlantComponents.BackColor = System.Drawing.SystemColors.Window
        Me.tvaPlantComponents.Columns.Add(Me.tcName)
        Me.tvaPlantComponents.Columns.Add(Me.tcCompCoolCap)
        Me.tvaPlantComponents.Columns.Add(Me.tcCompHeatCap)
        Me.tvaPlantComponents.Columns.Add(Me.tcMethod)
        Me.tvaPlantComponents.Columns.Add(Me.tcIndoorUnits)
        Me.tvaPlantComponents.Columns.Add(Me.tcAppliedUnit)
        Me.tvaPlantComponents.DefaultToolTipProvider = Nothing
        Me.tvaPlantComponents.DisplayDraggingNodes = true
        Me.tvaPlantComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaPlantComponents.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaPlantComponents.FullRowSelect = true
        Me.tvaPlantComponents.HighlightDropPosition = false
        Me.tvaPlantComponents.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaPlantComponents.Location = New System.Drawing.Point(3, 16)
        Me.tvaPlantComponents.Model = Nothing
        Me.tvaPlantComponents.Name = "tvaPlantComponents"
        Me.tvaPlantComponents.NodeControls.Add(Me.nIcon)
        Me.tvaPlantComponents.NodeControls.Add(Me.nName)
        Me.tvaPlantComponents.NodeControls.Add(Me.nCompCoolCap)
        Me.tvaPlantComponents.NodeControls.Add(Me.nCompHeatCap)
        Me.tvaPlantComponents.NodeControls.Add(Me.nAppliedUnit)
        Me.tvaPlantComponents.NodeControls.Add(Me.nMethod)
        Me.tvaPlantComponents.NodeControls.Add(Me.nAttachedUnits)
        Me.tvaPlantComponents.SelectedNode = Nothing
        Me.tvaPlantComponents.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaPlantComponents.ShowNodeToolTips = true
        Me.tvaPlantComponents.Size = New System.Drawing.Size(444, 599)
        Me.tvaPlantComponents.TabIndex = 0
        Me.tvaPlantComponents.UseColumns = true
        '
        'tcName
        '
        Me.tcName.Header = "Name"
        Me.tcName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcName.TooltipText = "Name"
        Me.tcName.Width = 150
        '
        'tcCompCoolCap
        '
        Me.tcCompCoolCap.Header = "Cooling Capacity"
        Me.tcCompCoolCap.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCompCoolCap.TooltipText = "Cooling Capacity"
        '
        'tcCompHeatCap
        '
        Me.tcCompHeatCap.Header = "Heating Capacity"
        Me.tcCompHeatCap.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCompHeatCap.TooltipText = "Heating Capacity"
        '
        'tcMethod
        '
        Me.tcMethod.Header = "Operation Method"
        Me.tcMethod.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcMethod.TooltipText = "Operation Method"
        '
        'tcIndoorUnits
        '
        Me.tcIndoorUnits.Header = "No. of Attached Units"
        Me.tcIndoorUnits.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcIndoorUnits.TooltipText = Nothing
        '
        'tcAppliedUnit
        '
        Me.tcAppliedUnit.Header = "Applied Unit"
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
        Me.nName.EditEnabled = false
        Me.nName.IncrementalSearchEnabled = true
        Me.nName.LeftMargin = 3
        Me.nName.ParentColumn = Me.tcName
        Me.nName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nName.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nCompCoolCap
        '
        Me.nCompCoolCap.DataPropertyName = "CoolingCapacityString"
        Me.nCompCoolCap.EditEnabled = false
        Me.nCompCoolCap.IncrementalSearchEnabled = true
        Me.nCompCoolCap.LeftMargin = 3
        Me.nCompCoolCap.ParentColumn = Me.tcCompCoolCap
        Me.nCompCoolCap.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nCompCoolCap.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nCompHeatCap
        '
        Me.nCompHeatCap.DataPropertyName = "HeatingCapacityString"
        Me.nCompHeatCap.EditEnabled = false
        Me.nCompHeatCap.IncrementalSearchEnabled = true
        Me.nCompHeatCap.LeftMargin = 3
        Me.nCompHeatCap.ParentColumn = Me.tcCompHeatCap
        Me.nCompHeatCap.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nCompHeatCap.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nAppliedUnit
        '
        Me.nAppliedUnit.DataPropertyName = "AppliedUnit"
        Me.nAppliedUnit.EditEnabled = false
        Me.nAppliedUnit.IncrementalSearchEnabled = true
        Me.nAppliedUnit.LeftMargin = 3
        Me.nAppliedUnit.ParentColumn = Me.tcAppliedUnit
        Me.nAppliedUnit.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nAppliedUnit.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nMethod
        '
        Me.nMethod.DataPropertyName = "MethodString"
        Me.nMethod.EditEnabled = false
        Me.nMethod.IncrementalSearchEnabled = true
        Me.nMethod.LeftMargin = 3
        Me.nMethod.ParentColumn = Me.tcMethod
        Me.nMethod.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nAttachedUnits
        '
        Me.nAttachedUnits.DataPropertyName = "AttachedUnits"
        Me.nAttachedUnits.EditEnabled = false
        Me.nAttachedUnits.IncrementalSearchEnabled = true
        Me.nAttachedUnits.LeftMargin = 3
        Me.nAttachedUnits.ParentColumn = Me.tcIndoorUnits
        Me.nAttachedUnits.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'grpOutdoorUnits
        '
        Me.grpOutdoorUnits.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grpOutdoorUnits.Controls.Add(Me.tlpOutdoorUnits)
        Me.grpOutdoorUnits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpOutdoorUnits.Location = New System.Drawing.Point(0, 0)
        Me.grpOutdoorUnits.Name = "grpOutdoorUnits"
        Me.grpOutdoorUnits.Size = New System.Drawing.Size(531, 618)
        Me.grpOutdoorUnits.TabIndex = 1
        Me.grpOutdoorUnits.TabStop = false
        Me.grpOutdoorUnits.Text = "Database"
        '
        'tlpOutdoorUnits
        '
        Me.tlpOutdoorUnits.AutoSize = true
        Me.tlpOutdoorUnits.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpOutdoorUnits.ColumnCount = 1
        Me.tlpOutdoorUnits.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.tlpOutdoorUnits.Controls.Add(Me.tvaDBOutdoorUnits, 0, 1)
        Me.tlpOutdoorUnits.Controls.Add(Me.tlpFilter, 0, 0)
        Me.tlpOutdoorUnits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpOutdoorUnits.Location = New System.Drawing.Point(3, 16)
        Me.tlpOutdoorUnits.Name = "tlpOutdoorUnits"
        Me.tlpOutdoorUnits.RowCount = 2
        Me.tlpOutdoorUnits.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpOutdoorUnits.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.tlpOutdoorUnits.Size = New System.Drawing.Size(525, 599)
        Me.tlpOutdoorUnits.TabIndex = 0
        '
        'tvaDBOutdoorUnits
        '
        Me.tvaDBOutdoorUnits.BackColor = System.Drawing.SystemColors.Window
        Me.tvaDBOutdoorUnits.Columns.Add(Me.tcManu)
        Me.tvaDBOutdoorUnits.Columns.Add(Me.tcCatalog)
        Me.tvaDBOutdoorUnits.Columns.Add(Me.tcImage)
        Me.tvaDBOutdoorUnits.Columns.Add(Me.tcCode)
        Me.tvaDBOutdoorUnits.Columns.Add(Me.tcCoolCap)
        Me.tvaDBOutdoorUnits.Columns.Add(Me.tcCoolInput)
        Me.tvaDBOutdoorUnits.Columns.Add(Me.tcHeatCap)
        Me.tvaDBOutdoorUnits.Columns.Add(Me.tcHeatInput)
        Me.tvaDBOutdoorUnits.Columns.Add(Me.tcMaxUnits)
        Me.tvaDBOutdoorUnits.Columns.Add(Me.tcUnitType)
        Me.tvaDBOutdoorUnits.Columns.Add(Me.tcOpMeth)
        Me.tvaDBOutdoorUnits.DefaultToolTipProvider = Nothing
        Me.tvaDBOutdoorUnits.DisplayDraggingNodes = true
        Me.tvaDBOutdoorUnits.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaDBOutdoorUnits.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaDBOutdoorUnits.FullRowSelect = true
        Me.tvaDBOutdoorUnits.LineColor = System.Drawing.SystemColors.Control
        Me.tvaDBOutdoorUnits.Location = New System.Drawing.Point(3, 102)
        Me.tvaDBOutdoorUnits.Model = Nothing
        Me.tvaDBOutdoorUnits.Name = "tvaDBOutdoorUnits"
        Me.tvaDBOutdoorUnits.NodeControls.Add(Me.nManuLogo)
        Me.tvaDBOutdoorUnits.NodeControls.Add(Me.nManu)
        Me.tvaDBOutdoorUnits.NodeControls.Add(Me.nCatalog)
        Me.tvaDBOutdoorUnits.NodeControls.Add(Me.nOUName)
        Me.tvaDBOutdoorUnits.NodeControls.Add(Me.nCoolCap)
        Me.tvaDBOutdoorUnits.NodeControls.Add(Me.nCoolInput)
        Me.tvaDBOutdoorUnits.NodeControls.Add(Me.nHeatCap)
        Me.tvaDBOutdoorUnits.NodeControls.Add(Me.nHeatInput)
        Me.tvaDBOutdoorUnits.NodeControls.Add(Me.nImage)
        Me.tvaDBOutdoorUnits.NodeControls.Add(Me.nMaxUnits)
        Me.tvaDBOutdoorUnits.NodeControls.Add(Me.nUnitType)
        Me.tvaDBOutdoorUnits.NodeControls.Add(Me.nOUMethod)
        Me.tvaDBOutdoorUnits.RowHeight = 32
        Me.tvaDBOutdoorUnits.SelectedNode = Nothing
        Me.tvaDBOutdoorUnits.ShowLines = false
        Me.tvaDBOutdoorUnits.ShowNodeToolTips = true
        Me.tvaDBOutdoorUnits.ShowPlusMinus = false
        Me.tvaDBOutdoorUnits.Size = New System.Drawing.Size(519, 494)
        Me.tvaDBOutdoorUnits.TabIndex = 0
        Me.tvaDBOutdoorUnits.UseColumns = true
        '
        'tcManu
        '
        Me.tcManu.Header = "Manufacturer"
        Me.tcManu.Sortable = true
        Me.tcManu.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcManu.TooltipText = "Manufacturer"
        Me.tcManu.Width = 150
        '
        'tcCatalog
        '
        Me.tcCatalog.Header = "Catalog"
        Me.tcCatalog.Sortable = true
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
        'tcCode
        '
        Me.tcCode.Header = "Model"
        Me.tcCode.Sortable = true
        Me.tcCode.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCode.TooltipText = "Model"
        Me.tcCode.Width = 100
        '
        'tcCoolCap
        '
        Me.tcCoolCap.Header = "Cooling Capacity"
        Me.tcCoolCap.Sortable = true
        Me.tcCoolCap.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCoolCap.TooltipText = "Cooling Capacity"
        '
        'tcCoolInput
        '
        Me.tcCoolInput.Header = "Cooling Power Input"
        Me.tcCoolInput.Sortable = true
        Me.tcCoolInput.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCoolInput.TooltipText = "Cooling Power Input"
        '
        'tcHeatCap
        '
        Me.tcHeatCap.Header = "Heating Capacity"
        Me.tcHeatCap.Sortable = true
        Me.tcHeatCap.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHeatCap.TooltipText = "Heating Capacity"
        '
        'tcHeatInput
        '
        Me.tcHeatInput.Header = "Heating Power Input"
        Me.tcHeatInput.Sortable = true
        Me.tcHeatInput.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHeatInput.TooltipText = "Heating Power Input"
        '
        'tcMaxUnits
        '
        Me.tcMaxUnits.Header = "Max Indoor Units"
        Me.tcMaxUnits.Sortable = true
        Me.tcMaxUnits.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcMaxUnits.TooltipText = Nothing
        '
        'tcUnitType
        '
        Me.tcUnitType.Header = "Unit Type"
        Me.tcUnitType.Sortable = true
        Me.tcUnitType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcUnitType.TooltipText = "Unit Type"
        Me.tcUnitType.Width = 80
        '
        'tcOpMeth
        '
        Me.tcOpMeth.Header = "Operation Method"
        Me.tcOpMeth.Sortable = true
        Me.tcOpMeth.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcOpMeth.TooltipText = "Operation Method"
        Me.tcOpMeth.Width = 80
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
        Me.nManu.EditEnabled = false
        Me.nManu.IncrementalSearchEnabled = true
        Me.nManu.LeftMargin = 3
        Me.nManu.ParentColumn = Me.tcManu
        Me.nManu.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nManu.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nCatalog
        '
        Me.nCatalog.DataPropertyName = "Catalog"
        Me.nCatalog.EditEnabled = false
        Me.nCatalog.IncrementalSearchEnabled = true
        Me.nCatalog.LeftMargin = 3
        Me.nCatalog.ParentColumn = Me.tcCatalog
        Me.nCatalog.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nCatalog.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nOUName
        '
        Me.nOUName.DataPropertyName = "OutdoorUnitName"
        Me.nOUName.EditEnabled = false
        Me.nOUName.IncrementalSearchEnabled = true
        Me.nOUName.LeftMargin = 3
        Me.nOUName.ParentColumn = Me.tcCode
        Me.nOUName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nOUName.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nCoolCap
        '
        Me.nCoolCap.DataPropertyName = "CoolingCapacity"
        Me.nCoolCap.EditEnabled = false
        Me.nCoolCap.IncrementalSearchEnabled = true
        Me.nCoolCap.LeftMargin = 3
        Me.nCoolCap.ParentColumn = Me.tcCoolCap
        Me.nCoolCap.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nCoolCap.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nCoolInput
        '
        Me.nCoolInput.DataPropertyName = "CoolingInput"
        Me.nCoolInput.EditEnabled = false
        Me.nCoolInput.IncrementalSearchEnabled = true
        Me.nCoolInput.LeftMargin = 3
        Me.nCoolInput.ParentColumn = Me.tcCoolInput
        Me.nCoolInput.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nCoolInput.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nHeatCap
        '
        Me.nHeatCap.DataPropertyName = "HeatingCapacity"
        Me.nHeatCap.EditEnabled = false
        Me.nHeatCap.IncrementalSearchEnabled = true
        Me.nHeatCap.LeftMargin = 3
        Me.nHeatCap.ParentColumn = Me.tcHeatCap
        Me.nHeatCap.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nHeatCap.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nHeatInput
        '
        Me.nHeatInput.DataPropertyName = "HeatingInput"
        Me.nHeatInput.EditEnabled = false
        Me.nHeatInput.IncrementalSearchEnabled = true
        Me.nHeatInput.LeftMargin = 3
        Me.nHeatInput.ParentColumn = Me.tcHeatInput
        Me.nHeatInput.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nHeatInput.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nImage
        '
        Me.nImage.DataPropertyName = "OutdoorUnitImage"
        Me.nImage.LeftMargin = 1
        Me.nImage.ParentColumn = Me.tcImage
        Me.nImage.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nMaxUnits
        '
        Me.nMaxUnits.DataPropertyName = "MaxUnits"
        Me.nMaxUnits.EditEnabled = false
        Me.nMaxUnits.IncrementalSearchEnabled = true
        Me.nMaxUnits.LeftMargin = 3
        Me.nMaxUnits.ParentColumn = Me.tcMaxUnits
        Me.nMaxUnits.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nMaxUnits.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nUnitType
        '
        Me.nUnitType.DataPropertyName = "TypeString"
        Me.nUnitType.EditEnabled = false
        Me.nUnitType.IncrementalSearchEnabled = true
        Me.nUnitType.LeftMargin = 3
        Me.nUnitType.ParentColumn = Me.tcUnitType
        Me.nUnitType.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nUnitType.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'nOUMethod
        '
        Me.nOUMethod.DataPropertyName = "MethodString"
        Me.nOUMethod.EditEnabled = false
        Me.nOUMethod.IncrementalSearchEnabled = true
        Me.nOUMethod.LeftMargin = 3
        Me.nOUMethod.ParentColumn = Me.tcOpMeth
        Me.nOUMethod.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.nOUMethod.VerticalAlign = EDSL.Controls.Tree.VerticalAlignment.Top
        '
        'tlpFilter
        '
        Me.tlpFilter.AutoSize = true
        Me.tlpFilter.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpFilter.ColumnCount = 2
        Me.tlpFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.tlpFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50!))
        Me.tlpFilter.Controls.Add(Me.tlpFilterByModel, 0, 3)
        Me.tlpFilter.Controls.Add(Me.chkFilterByType, 0, 0)
        Me.tlpFilter.Controls.Add(Me.tlpFilterByManufacturer, 0, 2)
        Me.tlpFilter.Controls.Add(Me.chkFilterByMethod, 1, 0)
        Me.tlpFilter.Controls.Add(Me.tlpFilterByCatalog, 1, 2)
        Me.tlpFilter.Controls.Add(Me.chkFilterBySize, 0, 1)
        Me.tlpFilter.Controls.Add(Me.chkFilterByMaxUnits, 1, 1)
        Me.tlpFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpFilter.Location = New System.Drawing.Point(0, 0)
        Me.tlpFilter.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpFilter.Name = "tlpFilter"
        Me.tlpFilter.RowCount = 4
        Me.tlpFilter.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpFilter.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpFilter.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpFilter.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpFilter.Size = New System.Drawing.Size(525, 99)
        Me.tlpFilter.TabIndex = 1
        '
        'tlpFilterByModel
        '
        Me.tlpFilterByModel.AutoSize = true
        Me.tlpFilterByModel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpFilterByModel.ColumnCount = 2
        Me.tlpFilter.SetColumnSpan(Me.tlpFilterByModel, 2)
        Me.tlpFilterByModel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpFilterByModel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.tlpFilterByModel.Controls.Add(Me.lblFilterByModel, 0, 0)
        Me.tlpFilterByModel.Controls.Add(Me.txtFilterByModel, 1, 0)
        Me.tlpFilterByModel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpFilterByModel.Location = New System.Drawing.Point(0, 73)
        Me.tlpFilterByModel.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpFilterByModel.Name = "tlpFilterByModel"
        Me.tlpFilterByModel.RowCount = 1
        Me.tlpFilterByModel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.tlpFilterByModel.Size = New System.Drawing.Size(525, 26)
        Me.tlpFilterByModel.TabIndex = 7
        '
        'lblFilterByModel
        '
        Me.lblFilterByModel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilterByModel.AutoSize = true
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
        Me.txtFilterByModel.Size = New System.Drawing.Size(410, 20)
        Me.txtFilterByModel.TabIndex = 5
        '
        'chkFilterByType
        '
        Me.chkFilterByType.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.chkFilterByType.AutoEllipsis = true
        Me.chkFilterByType.Checked = true
        Me.chkFilterByType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFilterByType.Location = New System.Drawing.Point(3, 3)
        Me.chkFilterByType.Name = "chkFilterByType"
        Me.chkFilterByType.Size = New System.Drawing.Size(256, 17)
        Me.chkFilterByType.TabIndex = 2
        Me.chkFilterByType.Text = "Filter by unit type"
        Me.chkFilterByType.UseVisualStyleBackColor = true
        '
        'tlpFilterByManufacturer
        '
        Me.tlpFilterByManufacturer.AutoSize = true
        Me.tlpFilterByManufacturer.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpFilterByManufacturer.ColumnCount = 2
        Me.tlpFilterByManufacturer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpFilterByManufacturer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.tlpFilterByManufacturer.Controls.Add(Me.cmbFilterByManufacturer, 1, 0)
        Me.tlpFilterByManufacturer.Controls.Add(Me.lblFilterByManufacturer, 0, 0)
        Me.tlpFilterByManufacturer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpFilterByManufacturer.Location = New System.Drawing.Point(0, 46)
        Me.tlpFilterByManufacturer.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpFilterByManufacturer.Name = "tlpFilterByManufacturer"
        Me.tlpFilterByManufacturer.RowCount = 1
        Me.tlpFilterByManufacturer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.tlpFilterByManufacturer.Size = New System.Drawing.Size(262, 27)
        Me.tlpFilterByManufacturer.TabIndex = 5
        '
        'cmbFilterByManufacturer
        '
        Me.cmbFilterByManufacturer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbFilterByManufacturer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterByManufacturer.FormattingEnabled = true
        Me.cmbFilterByManufacturer.Location = New System.Drawing.Point(117, 3)
        Me.cmbFilterByManufacturer.Name = "cmbFilterByManufacturer"
        Me.cmbFilterByManufacturer.Size = New System.Drawing.Size(142, 21)
        Me.cmbFilterByManufacturer.TabIndex = 3
        '
        'lblFilterByManufacturer
        '
        Me.lblFilterByManufacturer.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilterByManufacturer.AutoSize = true
        Me.lblFilterByManufacturer.Location = New System.Drawing.Point(3, 7)
        Me.lblFilterByManufacturer.Name = "lblFilterByManufacturer"
        Me.lblFilterByManufacturer.Size = New System.Drawing.Size(108, 13)
        Me.lblFilterByManufacturer.TabIndex = 4
        Me.lblFilterByManufacturer.Text = "Filter by manufacturer"
        '
        'chkFilterByMethod
        '
        Me.chkFilterByMethod.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.chkFilterByMethod.AutoEllipsis = true
        Me.chkFilterByMethod.Checked = true
        Me.chkFilterByMethod.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFilterByMethod.Location = New System.Drawing.Point(265, 3)
        Me.chkFilterByMethod.Name = "chkFilterByMethod"
        Me.chkFilterByMethod.Size = New System.Drawing.Size(257, 17)
        Me.chkFilterByMethod.TabIndex = 8
        Me.chkFilterByMethod.Text = "Filter by operation method"
        Me.chkFilterByMethod.UseVisualStyleBackColor = true
        '
        'tlpFilterByCatalog
        '
        Me.tlpFilterByCatalog.AutoSize = true
        Me.tlpFilterByCatalog.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpFilterByCatalog.ColumnCount = 2
        Me.tlpFilterByCatalog.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpFilterByCatalog.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.tlpFilterByCatalog.Controls.Add(Me.cmbFilterByCatalog, 1, 0)
        Me.tlpFilterByCatalog.Controls.Add(Me.lblFilterByCatalog, 0, 0)
        Me.tlpFilterByCatalog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpFilterByCatalog.Location = New System.Drawing.Point(262, 46)
        Me.tlpFilterByCatalog.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpFilterByCatalog.Name = "tlpFilterByCatalog"
        Me.tlpFilterByCatalog.RowCount = 1
        Me.tlpFilterByCatalog.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.tlpFilterByCatalog.Size = New System.Drawing.Size(263, 27)
        Me.tlpFilterByCatalog.TabIndex = 6
        '
        'cmbFilterByCatalog
        '
        Me.cmbFilterByCatalog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbFilterByCatalog.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilterByCatalog.FormattingEnabled = true
        Me.cmbFilterByCatalog.Location = New System.Drawing.Point(90, 3)
        Me.cmbFilterByCatalog.Name = "cmbFilterByCatalog"
        Me.cmbFilterByCatalog.Size = New System.Drawing.Size(170, 21)
        Me.cmbFilterByCatalog.TabIndex = 4
        '
        'lblFilterByCatalog
        '
        Me.lblFilterByCatalog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilterByCatalog.AutoSize = true
        Me.lblFilterByCatalog.Location = New System.Drawing.Point(3, 7)
        Me.lblFilterByCatalog.Name = "lblFilterByCatalog"
        Me.lblFilterByCatalog.Size = New System.Drawing.Size(81, 13)
        Me.lblFilterByCatalog.TabIndex = 4
        Me.lblFilterByCatalog.Text = "Filter by catalog"
        '
        'chkFilterBySize
        '
        Me.chkFilterBySize.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.chkFilterBySize.AutoEllipsis = true
        Me.chkFilterBySize.Checked = true
        Me.chkFilterBySize.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFilterBySize.Location = New System.Drawing.Point(3, 26)
        Me.chkFilterBySize.Name = "chkFilterBySize"
        Me.chkFilterBySize.Size = New System.Drawing.Size(256, 17)
        Me.chkFilterBySize.TabIndex = 0
        Me.chkFilterBySize.Text = "Filter by capacity"
        Me.chkFilterBySize.UseVisualStyleBackColor = true
        '
        'chkFilterByMaxUnits
        '
        Me.chkFilterByMaxUnits.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.chkFilterByMaxUnits.AutoEllipsis = true
        Me.chkFilterByMaxUnits.Checked = true
        Me.chkFilterByMaxUnits.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFilterByMaxUnits.Location = New System.Drawing.Point(265, 26)
        Me.chkFilterByMaxUnits.Name = "chkFilterByMaxUnits"
        Me.chkFilterByMaxUnits.Size = New System.Drawing.Size(257, 17)
        Me.chkFilterByMaxUnits.TabIndex = 9
        Me.chkFilterByMaxUnits.Text = "Filter by maximum attached units"
        Me.chkFilterByMaxUnits.UseVisualStyleBackColor = true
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
        Me.imgTreeIcons.ImageStream = CType(resources.GetObject("imgTreeIcons.ImageStream"),System.Windows.Forms.ImageListStreamer)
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
        Me.scMain.Panel1.Controls.Add(Me.grpPlantComponents)
        Me.scMain.Panel1MinSize = 100
        '
        'scMain.Panel2
        '
        Me.scMain.Panel2.Controls.Add(Me.grpOutdoorUnits)
        Me.scMain.Panel2MinSize = 100
        Me.scMain.Size = New System.Drawing.Size(988, 618)
        Me.scMain.SplitterDistance = 450
        Me.scMain.SplitterWidth = 7
        Me.scMain.TabIndex = 4
        '
        'pnlPlantSide
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.scMain)
        Me.Name = "pnlPlantSide"
        Me.Size = New System.Drawing.Size(988, 618)
        Me.grpPlantComponents.ResumeLayout(false)
        Me.grpOutdoorUnits.ResumeLayout(false)
        Me.grpOutdoorUnits.PerformLayout
        Me.tlpOutdoorUnits.ResumeLayout(false)
        Me.tlpOutdoorUnits.PerformLayout
        Me.tlpFilter.ResumeLayout(false)
        Me.tlpFilter.PerformLayout
        Me.tlpFilterByModel.ResumeLayout(false)
        Me.tlpFilterByModel.PerformLayout
        Me.tlpFilterByManufacturer.ResumeLayout(false)
        Me.tlpFilterByManufacturer.PerformLayout
        Me.tlpFilterByCatalog.ResumeLayout(false)
        Me.tlpFilterByCatalog.PerformLayout
        Me.cmsOutdoorUnits.ResumeLayout(false)
        Me.scMain.Panel1.ResumeLayout(false)
        Me.scMain.Panel2.ResumeLayout(false)
        Me.scMain.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub

    Friend WithEvents grpPlantComponents As GroupBox
    Friend WithEvents grpOutdoorUnits As GroupBox
    Friend WithEvents tvaPlantComponents As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tlpOutdoorUnits As TableLayoutPanel
    Friend WithEvents tvaDBOutdoorUnits As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcManu As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCode As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCoolCap As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCoolInput As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcHeatCap As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcHeatInput As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcImage As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nManu As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nManuLogo As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nOUName As EDSL.Controls.Tree.NodeControls.NodeTextBox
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
    Friend WithEvents cmsOutdoorUnits As ContextMenuStrip
    Friend WithEvents cmiDeapply As ToolStripMenuItem
    Friend WithEvents imgTreeIcons As ImageList
    Friend WithEvents nIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nCatalog As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcCatalog As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tlpFilter As TableLayoutPanel
    Friend WithEvents chkFilterBySize As CheckBox
    Friend WithEvents chkFilterByType As CheckBox
    Friend WithEvents tlpFilterByManufacturer As TableLayoutPanel
    Friend WithEvents cmbFilterByManufacturer As ComboBox
    Friend WithEvents tlpFilterByCatalog As TableLayoutPanel
    Friend WithEvents cmbFilterByCatalog As ComboBox
    Friend WithEvents lblFilterByCatalog As Label
    Friend WithEvents lblFilterByManufacturer As Label
    Friend WithEvents tlpFilterByModel As TableLayoutPanel
    Friend WithEvents lblFilterByModel As Label
    Friend WithEvents txtFilterByModel As TextBox
    Friend WithEvents tcMethod As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcIndoorUnits As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcMaxUnits As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents chkFilterByMethod As CheckBox
    Friend WithEvents chkFilterByMaxUnits As CheckBox
    Friend WithEvents nOUMethod As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nMaxUnits As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nMethod As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nAttachedUnits As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents scMain As SplitContainer
    Friend WithEvents tcUnitType As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcOpMeth As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nUnitType As EDSL.Controls.Tree.NodeControls.NodeTextBox
End Class
