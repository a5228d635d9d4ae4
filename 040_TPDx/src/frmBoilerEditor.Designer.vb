<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBoilerEditor
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBoilerEditor))
        Dim ReportDataSource1 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
        Dim ReportDataSource2 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
        Dim ReportDataSource3 As Microsoft.Reporting.WinForms.ReportDataSource = New Microsoft.Reporting.WinForms.ReportDataSource()
        Me.ProfilePointBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.tlpBoiler = New System.Windows.Forms.TableLayoutPanel()
        Me.grpIndividual = New System.Windows.Forms.GroupBox()
        Me.tlpSetup = New System.Windows.Forms.TableLayoutPanel()
        Me.tvwBoilers = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcName = New EDSL.Controls.Tree.TreeColumn()
        Me.tcHeatPump = New EDSL.Controls.Tree.TreeColumn()
        Me.tcFuel = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCap = New EDSL.Controls.Tree.TreeColumn()
        Me.nodIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodFuel = New EDSL.Controls.Tree.NodeControls.NodeComboBox()
        Me.nodCapacity = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodHP = New EDSL.Controls.Tree.NodeControls.NodeCheckBox()
        Me.nodCarb = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.flpSetup = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnNormaliseCap = New System.Windows.Forms.Button()
        Me.btnEqualCap = New System.Windows.Forms.Button()
        Me.btnMoveDown = New System.Windows.Forms.Button()
        Me.btnMoveUp = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStrategy = New System.Windows.Forms.Label()
        Me.radSerial = New System.Windows.Forms.RadioButton()
        Me.radParrallel = New System.Windows.Forms.RadioButton()
        Me.radSerialPlus = New System.Windows.Forms.RadioButton()
        Me.tcGraphs = New System.Windows.Forms.TabControl()
        Me.tpEff = New System.Windows.Forms.TabPage()
        Me.tlpEff = New System.Windows.Forms.TableLayoutPanel()
        Me.rptGraph = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.tpCO2 = New System.Windows.Forms.TabPage()
        Me.tlpCO2 = New System.Windows.Forms.TableLayoutPanel()
        Me.rptCO2 = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.lblCarbon = New System.Windows.Forms.Label()
        Me.grpSelected = New System.Windows.Forms.GroupBox()
        Me.tlpCurrent = New System.Windows.Forms.TableLayoutPanel()
        Me.rptSelected = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.tvwEff = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcPL = New EDSL.Controls.Tree.TreeColumn()
        Me.tcEff = New EDSL.Controls.Tree.TreeColumn()
        Me.nodX = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodY = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.flpSelected = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnPtClear = New System.Windows.Forms.Button()
        Me.btnPtDel = New System.Windows.Forms.Button()
        Me.btnPtAdd = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.imgs = New System.Windows.Forms.ImageList(Me.components)
        Me.ttBoilerEditor = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.ProfilePointBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpBoiler.SuspendLayout()
        Me.grpIndividual.SuspendLayout()
        Me.tlpSetup.SuspendLayout()
        Me.flpSetup.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.tcGraphs.SuspendLayout()
        Me.tpEff.SuspendLayout()
        Me.tlpEff.SuspendLayout()
        Me.tpCO2.SuspendLayout()
        Me.tlpCO2.SuspendLayout()
        Me.grpSelected.SuspendLayout()
        Me.tlpCurrent.SuspendLayout()
        Me.flpSelected.SuspendLayout()
        Me.SuspendLayout()
        '
        'ProfilePointBindingSource
        '
        '
        'tlpBoiler
        '
        Me.tlpBoiler.ColumnCount = 2
        Me.tlpBoiler.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBoiler.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 260.0!))
        Me.tlpBoiler.Controls.Add(Me.grpIndividual, 0, 0)
        Me.tlpBoiler.Controls.Add(Me.grpSelected, 0, 1)
        Me.tlpBoiler.Controls.Add(Me.btnOK, 1, 2)
        Me.tlpBoiler.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpBoiler.Location = New System.Drawing.Point(0, 0)
        Me.tlpBoiler.Name = "tlpBoiler"
        Me.tlpBoiler.RowCount = 3
        Me.tlpBoiler.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBoiler.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.tlpBoiler.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpBoiler.Size = New System.Drawing.Size(754, 525)
        Me.tlpBoiler.TabIndex = 0
        '
        'grpIndividual
        '
        Me.tlpBoiler.SetColumnSpan(Me.grpIndividual, 2)
        Me.grpIndividual.Controls.Add(Me.tlpSetup)
        Me.grpIndividual.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpIndividual.Location = New System.Drawing.Point(3, 3)
        Me.grpIndividual.Name = "grpIndividual"
        Me.grpIndividual.Size = New System.Drawing.Size(748, 288)
        Me.grpIndividual.TabIndex = 1
        Me.grpIndividual.TabStop = False
        Me.grpIndividual.Text = "Boiler Setup"
        '
        'tlpSetup
        '
        Me.tlpSetup.ColumnCount = 2
        Me.tlpSetup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpSetup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 280.0!))
        Me.tlpSetup.Controls.Add(Me.tvwBoilers, 0, 0)
        Me.tlpSetup.Controls.Add(Me.flpSetup, 0, 1)
        Me.tlpSetup.Controls.Add(Me.TableLayoutPanel2, 0, 2)
        Me.tlpSetup.Controls.Add(Me.tcGraphs, 1, 0)
        Me.tlpSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpSetup.Location = New System.Drawing.Point(3, 16)
        Me.tlpSetup.Name = "tlpSetup"
        Me.tlpSetup.RowCount = 3
        Me.tlpSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.tlpSetup.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpSetup.Size = New System.Drawing.Size(742, 269)
        Me.tlpSetup.TabIndex = 0
        '
        'tvwBoilers
        '
        Me.tvwBoilers.BackColor = System.Drawing.SystemColors.Window
        Me.tvwBoilers.Columns.Add(Me.tcName)
        Me.tvwBoilers.Columns.Add(Me.tcHeatPump)
        Me.tvwBoilers.Columns.Add(Me.tcFuel)
        Me.tvwBoilers.Columns.Add(Me.tcCap)
        Me.tvwBoilers.DefaultToolTipProvider = Nothing
        Me.tvwBoilers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwBoilers.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwBoilers.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwBoilers.Location = New System.Drawing.Point(3, 3)
        Me.tvwBoilers.Model = Nothing
        Me.tvwBoilers.Name = "tvwBoilers"
        Me.tvwBoilers.NodeControls.Add(Me.nodIcon)
        Me.tvwBoilers.NodeControls.Add(Me.nodName)
        Me.tvwBoilers.NodeControls.Add(Me.nodFuel)
        Me.tvwBoilers.NodeControls.Add(Me.nodCapacity)
        Me.tvwBoilers.NodeControls.Add(Me.nodHP)
        Me.tvwBoilers.NodeControls.Add(Me.nodCarb)
        Me.tvwBoilers.SelectedNode = Nothing
        Me.tvwBoilers.ShowLines = False
        Me.tvwBoilers.ShowPlusMinus = False
        Me.tvwBoilers.Size = New System.Drawing.Size(456, 156)
        Me.tvwBoilers.TabIndex = 0
        Me.tvwBoilers.Text = "TreeViewAdv1"
        Me.tvwBoilers.UseColumns = True
        '
        'tcName
        '
        Me.tcName.Header = "Boiler Name"
        Me.tcName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcName.TooltipText = Nothing
        Me.tcName.Width = 120
        '
        'tcHeatPump
        '
        Me.tcHeatPump.Header = "Heat Pump"
        Me.tcHeatPump.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHeatPump.TooltipText = Nothing
        Me.tcHeatPump.Width = 65
        '
        'tcFuel
        '
        Me.tcFuel.Header = "Fuel Source"
        Me.tcFuel.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcFuel.TooltipText = Nothing
        Me.tcFuel.Width = 150
        '
        'tcCap
        '
        Me.tcCap.Header = "% of Total Capacity"
        Me.tcCap.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCap.TooltipText = Nothing
        Me.tcCap.Width = 110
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
        Me.nodName.EditOnClick = True
        Me.nodName.IncrementalSearchEnabled = True
        Me.nodName.LeftMargin = 0
        Me.nodName.ParentColumn = Me.tcName
        Me.nodName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodFuel
        '
        Me.nodFuel.DataPropertyName = "FuelSource"
        Me.nodFuel.DropDownItems.Add("< Unassigned >")
        Me.nodFuel.DropDownItems.Add("Biomass")
        Me.nodFuel.DropDownItems.Add("Biogas")
        Me.nodFuel.DropDownItems.Add("Waste Heat")
        Me.nodFuel.DropDownItems.Add("Natural Gas")
        Me.nodFuel.DropDownItems.Add("LPG")
        Me.nodFuel.DropDownItems.Add("Fuel Oil")
        Me.nodFuel.DropDownItems.Add("Anthracite")
        Me.nodFuel.DropDownItems.Add("Duel Fuel Appliances (Mineral + Wood)")
        Me.nodFuel.DropDownItems.Add("Manufactured Smokeless Fuel (inc. Coke)")
        Me.nodFuel.DropDownItems.Add("Coal")
        Me.nodFuel.DropDownItems.Add("Grid Supplied Electricity")
        Me.nodFuel.DropDownItems.Add("District Heating")
        Me.nodFuel.EditOnClick = True
        Me.nodFuel.IncrementalSearchEnabled = True
        Me.nodFuel.LeftMargin = 3
        Me.nodFuel.ParentColumn = Me.tcFuel
        Me.nodFuel.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodCapacity
        '
        Me.nodCapacity.DataPropertyName = "Capacity"
        Me.nodCapacity.EditOnClick = True
        Me.nodCapacity.IncrementalSearchEnabled = True
        Me.nodCapacity.LeftMargin = 0
        Me.nodCapacity.ParentColumn = Me.tcCap
        Me.nodCapacity.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodHP
        '
        Me.nodHP.DataPropertyName = "HeatPump"
        Me.nodHP.LeftMargin = 3
        Me.nodHP.ParentColumn = Me.tcHeatPump
        '
        'nodCarb
        '
        Me.nodCarb.DataPropertyName = "Carbon"
        Me.nodCarb.EditEnabled = False
        Me.nodCarb.IncrementalSearchEnabled = True
        Me.nodCarb.LeftMargin = 3
        Me.nodCarb.ParentColumn = Me.tcFuel
        '
        'flpSetup
        '
        Me.flpSetup.Controls.Add(Me.btnNormaliseCap)
        Me.flpSetup.Controls.Add(Me.btnEqualCap)
        Me.flpSetup.Controls.Add(Me.btnMoveDown)
        Me.flpSetup.Controls.Add(Me.btnMoveUp)
        Me.flpSetup.Controls.Add(Me.btnClear)
        Me.flpSetup.Controls.Add(Me.btnCopy)
        Me.flpSetup.Controls.Add(Me.btnRemove)
        Me.flpSetup.Controls.Add(Me.btnAdd)
        Me.flpSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpSetup.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.flpSetup.Location = New System.Drawing.Point(0, 162)
        Me.flpSetup.Margin = New System.Windows.Forms.Padding(0)
        Me.flpSetup.Name = "flpSetup"
        Me.flpSetup.Size = New System.Drawing.Size(462, 32)
        Me.flpSetup.TabIndex = 1
        '
        'btnNormaliseCap
        '
        Me.btnNormaliseCap.Image = CType(resources.GetObject("btnNormaliseCap.Image"), System.Drawing.Image)
        Me.btnNormaliseCap.Location = New System.Drawing.Point(435, 3)
        Me.btnNormaliseCap.Name = "btnNormaliseCap"
        Me.btnNormaliseCap.Size = New System.Drawing.Size(24, 24)
        Me.btnNormaliseCap.TabIndex = 7
        Me.btnNormaliseCap.UseVisualStyleBackColor = True
        '
        'btnEqualCap
        '
        Me.btnEqualCap.Image = CType(resources.GetObject("btnEqualCap.Image"), System.Drawing.Image)
        Me.btnEqualCap.Location = New System.Drawing.Point(405, 3)
        Me.btnEqualCap.Margin = New System.Windows.Forms.Padding(15, 3, 3, 3)
        Me.btnEqualCap.Name = "btnEqualCap"
        Me.btnEqualCap.Size = New System.Drawing.Size(24, 24)
        Me.btnEqualCap.TabIndex = 6
        Me.btnEqualCap.UseVisualStyleBackColor = True
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
        Me.btnMoveDown.Location = New System.Drawing.Point(363, 3)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(24, 24)
        Me.btnMoveDown.TabIndex = 5
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
        Me.btnMoveUp.Location = New System.Drawing.Point(333, 3)
        Me.btnMoveUp.Margin = New System.Windows.Forms.Padding(15, 3, 3, 3)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(24, 24)
        Me.btnMoveUp.TabIndex = 4
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Image = CType(resources.GetObject("btnClear.Image"), System.Drawing.Image)
        Me.btnClear.Location = New System.Drawing.Point(291, 3)
        Me.btnClear.Margin = New System.Windows.Forms.Padding(15, 3, 3, 3)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(24, 24)
        Me.btnClear.TabIndex = 3
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnCopy
        '
        Me.btnCopy.Image = CType(resources.GetObject("btnCopy.Image"), System.Drawing.Image)
        Me.btnCopy.Location = New System.Drawing.Point(249, 3)
        Me.btnCopy.Margin = New System.Windows.Forms.Padding(15, 3, 3, 3)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(24, 24)
        Me.btnCopy.TabIndex = 1
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Image = CType(resources.GetObject("btnRemove.Image"), System.Drawing.Image)
        Me.btnRemove.Location = New System.Drawing.Point(207, 3)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(24, 24)
        Me.btnRemove.TabIndex = 2
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Image = CType(resources.GetObject("btnAdd.Image"), System.Drawing.Image)
        Me.btnAdd.Location = New System.Drawing.Point(177, 3)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(24, 24)
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 260.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblStrategy, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.radSerial, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.radParrallel, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.radSerialPlus, 1, 2)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 197)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(456, 69)
        Me.TableLayoutPanel2.TabIndex = 2
        '
        'lblStrategy
        '
        Me.lblStrategy.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblStrategy.AutoSize = True
        Me.lblStrategy.Location = New System.Drawing.Point(65, 5)
        Me.lblStrategy.Name = "lblStrategy"
        Me.lblStrategy.Size = New System.Drawing.Size(82, 13)
        Me.lblStrategy.TabIndex = 0
        Me.lblStrategy.Text = "Control Strategy"
        '
        'radSerial
        '
        Me.radSerial.AutoSize = True
        Me.radSerial.Location = New System.Drawing.Point(153, 3)
        Me.radSerial.Name = "radSerial"
        Me.radSerial.Size = New System.Drawing.Size(100, 17)
        Me.radSerial.TabIndex = 1
        Me.radSerial.TabStop = True
        Me.radSerial.Text = "Serial: Standard"
        Me.radSerial.UseVisualStyleBackColor = True
        '
        'radParrallel
        '
        Me.radParrallel.AutoSize = True
        Me.radParrallel.Location = New System.Drawing.Point(153, 26)
        Me.radParrallel.Name = "radParrallel"
        Me.radParrallel.Size = New System.Drawing.Size(108, 17)
        Me.radParrallel.TabIndex = 2
        Me.radParrallel.TabStop = True
        Me.radParrallel.Text = "Parallel: Standard"
        Me.radParrallel.UseVisualStyleBackColor = True
        '
        'radSerialPlus
        '
        Me.radSerialPlus.AutoSize = True
        Me.radSerialPlus.Location = New System.Drawing.Point(153, 49)
        Me.radSerialPlus.Name = "radSerialPlus"
        Me.radSerialPlus.Size = New System.Drawing.Size(204, 17)
        Me.radSerialPlus.TabIndex = 3
        Me.radSerialPlus.TabStop = True
        Me.radSerialPlus.Text = "Staged: Only first unit runs at part load"
        Me.radSerialPlus.UseVisualStyleBackColor = True
        '
        'tcGraphs
        '
        Me.tcGraphs.Controls.Add(Me.tpEff)
        Me.tcGraphs.Controls.Add(Me.tpCO2)
        Me.tcGraphs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcGraphs.Location = New System.Drawing.Point(465, 3)
        Me.tcGraphs.Name = "tcGraphs"
        Me.tlpSetup.SetRowSpan(Me.tcGraphs, 3)
        Me.tcGraphs.SelectedIndex = 0
        Me.tcGraphs.Size = New System.Drawing.Size(274, 263)
        Me.tcGraphs.TabIndex = 3
        '
        'tpEff
        '
        Me.tpEff.Controls.Add(Me.tlpEff)
        Me.tpEff.Location = New System.Drawing.Point(4, 22)
        Me.tpEff.Name = "tpEff"
        Me.tpEff.Padding = New System.Windows.Forms.Padding(3)
        Me.tpEff.Size = New System.Drawing.Size(266, 237)
        Me.tpEff.TabIndex = 0
        Me.tpEff.Text = "Efficiency"
        Me.tpEff.UseVisualStyleBackColor = True
        '
        'tlpEff
        '
        Me.tlpEff.ColumnCount = 1
        Me.tlpEff.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpEff.Controls.Add(Me.rptGraph, 0, 0)
        Me.tlpEff.Controls.Add(Me.lblInfo, 0, 1)
        Me.tlpEff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpEff.Location = New System.Drawing.Point(3, 3)
        Me.tlpEff.Name = "tlpEff"
        Me.tlpEff.RowCount = 2
        Me.tlpEff.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpEff.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.tlpEff.Size = New System.Drawing.Size(260, 231)
        Me.tlpEff.TabIndex = 1
        '
        'rptGraph
        '
        Me.rptGraph.Dock = System.Windows.Forms.DockStyle.Fill
        ReportDataSource1.Name = "ProfilePoint"
        ReportDataSource1.Value = Me.ProfilePointBindingSource
        Me.rptGraph.LocalReport.DataSources.Add(ReportDataSource1)
        Me.rptGraph.LocalReport.ReportEmbeddedResource = "TPDx.rptGraph.rdlc"
        Me.rptGraph.Location = New System.Drawing.Point(3, 3)
        Me.rptGraph.Name = "rptGraph"
        Me.rptGraph.ShowBackButton = False
        Me.rptGraph.ShowContextMenu = False
        Me.rptGraph.ShowCredentialPrompts = False
        Me.rptGraph.ShowDocumentMapButton = False
        Me.rptGraph.ShowExportButton = False
        Me.rptGraph.ShowFindControls = False
        Me.rptGraph.ShowPageNavigationControls = False
        Me.rptGraph.ShowParameterPrompts = False
        Me.rptGraph.ShowPrintButton = False
        Me.rptGraph.ShowProgress = False
        Me.rptGraph.ShowPromptAreaButton = False
        Me.rptGraph.ShowRefreshButton = False
        Me.rptGraph.ShowStopButton = False
        Me.rptGraph.ShowToolBar = False
        Me.rptGraph.ShowZoomControl = False
        Me.rptGraph.Size = New System.Drawing.Size(254, 175)
        Me.rptGraph.TabIndex = 0
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(3, 181)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(252, 39)
        Me.lblInfo.TabIndex = 3
        Me.lblInfo.Text = "The above graph shows the combined efficiency of all boiler profiles according to" &
    " the selected control strategy."
        '
        'tpCO2
        '
        Me.tpCO2.Controls.Add(Me.tlpCO2)
        Me.tpCO2.Location = New System.Drawing.Point(4, 22)
        Me.tpCO2.Name = "tpCO2"
        Me.tpCO2.Padding = New System.Windows.Forms.Padding(3)
        Me.tpCO2.Size = New System.Drawing.Size(266, 237)
        Me.tpCO2.TabIndex = 1
        Me.tpCO2.Text = "Carbon"
        Me.tpCO2.UseVisualStyleBackColor = True
        '
        'tlpCO2
        '
        Me.tlpCO2.ColumnCount = 1
        Me.tlpCO2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpCO2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpCO2.Controls.Add(Me.rptCO2, 0, 0)
        Me.tlpCO2.Controls.Add(Me.lblCarbon, 0, 1)
        Me.tlpCO2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCO2.Location = New System.Drawing.Point(3, 3)
        Me.tlpCO2.Name = "tlpCO2"
        Me.tlpCO2.RowCount = 2
        Me.tlpCO2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpCO2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.tlpCO2.Size = New System.Drawing.Size(260, 231)
        Me.tlpCO2.TabIndex = 0
        '
        'rptCO2
        '
        Me.rptCO2.Dock = System.Windows.Forms.DockStyle.Fill
        ReportDataSource2.Name = "ProfilePoint"
        ReportDataSource2.Value = Me.ProfilePointBindingSource
        Me.rptCO2.LocalReport.DataSources.Add(ReportDataSource2)
        Me.rptCO2.LocalReport.ReportEmbeddedResource = "TPDx.rptGraph.rdlc"
        Me.rptCO2.Location = New System.Drawing.Point(3, 3)
        Me.rptCO2.Name = "rptCO2"
        Me.rptCO2.ShowBackButton = False
        Me.rptCO2.ShowContextMenu = False
        Me.rptCO2.ShowCredentialPrompts = False
        Me.rptCO2.ShowDocumentMapButton = False
        Me.rptCO2.ShowExportButton = False
        Me.rptCO2.ShowFindControls = False
        Me.rptCO2.ShowPageNavigationControls = False
        Me.rptCO2.ShowParameterPrompts = False
        Me.rptCO2.ShowPrintButton = False
        Me.rptCO2.ShowProgress = False
        Me.rptCO2.ShowPromptAreaButton = False
        Me.rptCO2.ShowRefreshButton = False
        Me.rptCO2.ShowStopButton = False
        Me.rptCO2.ShowToolBar = False
        Me.rptCO2.ShowZoomControl = False
        Me.rptCO2.Size = New System.Drawing.Size(254, 175)
        Me.rptCO2.TabIndex = 1
        '
        'lblCarbon
        '
        Me.lblCarbon.AutoSize = True
        Me.lblCarbon.Location = New System.Drawing.Point(3, 181)
        Me.lblCarbon.Name = "lblCarbon"
        Me.lblCarbon.Size = New System.Drawing.Size(228, 39)
        Me.lblCarbon.TabIndex = 0
        Me.lblCarbon.Text = "The above graph shows the combined carbon emissions of all boiler profiles accord" &
    "ing to the selected control strategy."
        '
        'grpSelected
        '
        Me.tlpBoiler.SetColumnSpan(Me.grpSelected, 2)
        Me.grpSelected.Controls.Add(Me.tlpCurrent)
        Me.grpSelected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpSelected.Enabled = False
        Me.grpSelected.Location = New System.Drawing.Point(3, 297)
        Me.grpSelected.Name = "grpSelected"
        Me.grpSelected.Size = New System.Drawing.Size(748, 194)
        Me.grpSelected.TabIndex = 3
        Me.grpSelected.TabStop = False
        Me.grpSelected.Text = "Selected Boiler (None)"
        '
        'tlpCurrent
        '
        Me.tlpCurrent.ColumnCount = 3
        Me.tlpCurrent.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.tlpCurrent.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tlpCurrent.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 262.0!))
        Me.tlpCurrent.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpCurrent.Controls.Add(Me.rptSelected, 2, 0)
        Me.tlpCurrent.Controls.Add(Me.tvwEff, 0, 0)
        Me.tlpCurrent.Controls.Add(Me.flpSelected, 1, 0)
        Me.tlpCurrent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCurrent.Location = New System.Drawing.Point(3, 16)
        Me.tlpCurrent.Name = "tlpCurrent"
        Me.tlpCurrent.RowCount = 1
        Me.tlpCurrent.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpCurrent.Size = New System.Drawing.Size(742, 175)
        Me.tlpCurrent.TabIndex = 0
        '
        'rptSelected
        '
        Me.rptSelected.Dock = System.Windows.Forms.DockStyle.Fill
        ReportDataSource3.Name = "ProfilePoint"
        ReportDataSource3.Value = Me.ProfilePointBindingSource
        Me.rptSelected.LocalReport.DataSources.Add(ReportDataSource3)
        Me.rptSelected.LocalReport.ReportEmbeddedResource = "TPDx.rptGraph.rdlc"
        Me.rptSelected.Location = New System.Drawing.Point(483, 3)
        Me.rptSelected.Name = "rptSelected"
        Me.rptSelected.ShowBackButton = False
        Me.rptSelected.ShowContextMenu = False
        Me.rptSelected.ShowCredentialPrompts = False
        Me.rptSelected.ShowDocumentMapButton = False
        Me.rptSelected.ShowExportButton = False
        Me.rptSelected.ShowFindControls = False
        Me.rptSelected.ShowPageNavigationControls = False
        Me.rptSelected.ShowParameterPrompts = False
        Me.rptSelected.ShowPrintButton = False
        Me.rptSelected.ShowProgress = False
        Me.rptSelected.ShowPromptAreaButton = False
        Me.rptSelected.ShowRefreshButton = False
        Me.rptSelected.ShowStopButton = False
        Me.rptSelected.ShowToolBar = False
        Me.rptSelected.ShowZoomControl = False
        Me.rptSelected.Size = New System.Drawing.Size(256, 169)
        Me.rptSelected.TabIndex = 2
        '
        'tvwEff
        '
        Me.tvwEff.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwEff.BackColor = System.Drawing.SystemColors.Window
        Me.tvwEff.Columns.Add(Me.tcPL)
        Me.tvwEff.Columns.Add(Me.tcEff)
        Me.tvwEff.DefaultToolTipProvider = Nothing
        Me.tvwEff.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwEff.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwEff.Location = New System.Drawing.Point(121, 3)
        Me.tvwEff.Model = Nothing
        Me.tvwEff.Name = "tvwEff"
        Me.tvwEff.NodeControls.Add(Me.nodX)
        Me.tvwEff.NodeControls.Add(Me.nodY)
        Me.tvwEff.SelectedNode = Nothing
        Me.tvwEff.ShowLines = False
        Me.tvwEff.ShowPlusMinus = False
        Me.tvwEff.Size = New System.Drawing.Size(164, 169)
        Me.tvwEff.TabIndex = 0
        Me.tvwEff.Text = "TreeViewAdv1"
        Me.tvwEff.UseColumns = True
        '
        'tcPL
        '
        Me.tcPL.Header = "Part Load (%)"
        Me.tcPL.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcPL.TooltipText = Nothing
        Me.tcPL.Width = 80
        '
        'tcEff
        '
        Me.tcEff.Header = "Efficiency (%)"
        Me.tcEff.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcEff.TooltipText = Nothing
        Me.tcEff.Width = 80
        '
        'nodX
        '
        Me.nodX.DataPropertyName = "X"
        Me.nodX.EditOnClick = True
        Me.nodX.IncrementalSearchEnabled = True
        Me.nodX.LeftMargin = 3
        Me.nodX.ParentColumn = Me.tcPL
        '
        'nodY
        '
        Me.nodY.DataPropertyName = "Y"
        Me.nodY.EditOnClick = True
        Me.nodY.IncrementalSearchEnabled = True
        Me.nodY.LeftMargin = 3
        Me.nodY.ParentColumn = Me.tcEff
        '
        'flpSelected
        '
        Me.flpSelected.Controls.Add(Me.btnPtClear)
        Me.flpSelected.Controls.Add(Me.btnPtDel)
        Me.flpSelected.Controls.Add(Me.btnPtAdd)
        Me.flpSelected.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpSelected.FlowDirection = System.Windows.Forms.FlowDirection.BottomUp
        Me.flpSelected.Location = New System.Drawing.Point(291, 3)
        Me.flpSelected.Name = "flpSelected"
        Me.flpSelected.Size = New System.Drawing.Size(186, 169)
        Me.flpSelected.TabIndex = 1
        '
        'btnPtClear
        '
        Me.btnPtClear.Image = My.Resources.Resources.bin
        Me.btnPtClear.Location = New System.Drawing.Point(3, 142)
        Me.btnPtClear.Margin = New System.Windows.Forms.Padding(3, 12, 3, 3)
        Me.btnPtClear.Name = "btnPtClear"
        Me.btnPtClear.Size = New System.Drawing.Size(24, 24)
        Me.btnPtClear.TabIndex = 0
        Me.btnPtClear.UseVisualStyleBackColor = True
        '
        'btnPtDel
        '
        Me.btnPtDel.Image = My.Resources.Resources.point_delete
        Me.btnPtDel.Location = New System.Drawing.Point(3, 103)
        Me.btnPtDel.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.btnPtDel.Name = "btnPtDel"
        Me.btnPtDel.Size = New System.Drawing.Size(24, 24)
        Me.btnPtDel.TabIndex = 1
        Me.btnPtDel.UseVisualStyleBackColor = True
        '
        'btnPtAdd
        '
        Me.btnPtAdd.Image = My.Resources.Resources.point_add
        Me.btnPtAdd.Location = New System.Drawing.Point(3, 76)
        Me.btnPtAdd.Margin = New System.Windows.Forms.Padding(3, 12, 3, 3)
        Me.btnPtAdd.Name = "btnPtAdd"
        Me.btnPtAdd.Size = New System.Drawing.Size(24, 24)
        Me.btnPtAdd.TabIndex = 2
        Me.btnPtAdd.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(699, 497)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(52, 25)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'imgs
        '
        Me.imgs.ImageStream = CType(resources.GetObject("imgs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgs.TransparentColor = System.Drawing.Color.Transparent
        Me.imgs.Images.SetKeyName(0, "blr")
        '
        'frmBoilerEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(754, 525)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpBoiler)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBoilerEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Boiler Editor"
        CType(Me.ProfilePointBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpBoiler.ResumeLayout(False)
        Me.grpIndividual.ResumeLayout(False)
        Me.tlpSetup.ResumeLayout(False)
        Me.tlpSetup.PerformLayout()
        Me.flpSetup.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.tcGraphs.ResumeLayout(False)
        Me.tpEff.ResumeLayout(False)
        Me.tlpEff.ResumeLayout(False)
        Me.tlpEff.PerformLayout()
        Me.tpCO2.ResumeLayout(False)
        Me.tlpCO2.ResumeLayout(False)
        Me.tlpCO2.PerformLayout()
        Me.grpSelected.ResumeLayout(False)
        Me.tlpCurrent.ResumeLayout(False)
        Me.flpSelected.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpBoiler As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpIndividual As System.Windows.Forms.GroupBox
    Friend WithEvents tlpSetup As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tvwBoilers As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcFuel As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCap As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents flpSetup As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnEqualCap As System.Windows.Forms.Button
    Friend WithEvents rptGraph As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents ProfilePointBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents imgs As System.Windows.Forms.ImageList
    Friend WithEvents nodIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nodName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodFuel As EDSL.Controls.Tree.NodeControls.NodeComboBox
    Friend WithEvents nodCapacity As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents cmbFuel As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblStrategy As System.Windows.Forms.Label
    Friend WithEvents radSerial As System.Windows.Forms.RadioButton
    Friend WithEvents radParrallel As System.Windows.Forms.RadioButton
    Friend WithEvents radSerialPlus As System.Windows.Forms.RadioButton
    Friend WithEvents tcHeatPump As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodHP As EDSL.Controls.Tree.NodeControls.NodeCheckBox
    Friend WithEvents btnNormaliseCap As System.Windows.Forms.Button
    Friend WithEvents ttBoilerEditor As System.Windows.Forms.ToolTip
    Friend WithEvents grpSelected As System.Windows.Forms.GroupBox
    Friend WithEvents tlpCurrent As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tvwEff As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcEff As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcPL As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents flpSelected As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnPtClear As System.Windows.Forms.Button
    Friend WithEvents btnPtDel As System.Windows.Forms.Button
    Friend WithEvents btnPtAdd As System.Windows.Forms.Button
    Friend WithEvents nodX As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodY As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents rptSelected As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tcGraphs As System.Windows.Forms.TabControl
    Friend WithEvents tpEff As System.Windows.Forms.TabPage
    Friend WithEvents tlpEff As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tpCO2 As System.Windows.Forms.TabPage
    Friend WithEvents tlpCO2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents rptCO2 As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents lblCarbon As System.Windows.Forms.Label
    Friend WithEvents nodCarb As EDSL.Controls.Tree.NodeControls.NodeTextBox
End Class
