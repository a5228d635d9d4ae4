<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlHDDZoneSetup
    Inherits DesignDayWizard.pnlBase

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlHDDZoneSetup))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.gbxZoneSelection = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblZoneTemp = New System.Windows.Forms.Label()
        Me.lblInf = New System.Windows.Forms.Label()
        Me.lblVent = New System.Windows.Forms.Label()
        Me.lblSizeMargin = New System.Windows.Forms.Label()
        Me.lblEmitterType = New System.Windows.Forms.Label()
        Me.lblRadiantProportion = New System.Windows.Forms.Label()
        Me.btnSet = New System.Windows.Forms.Button()
        Me.ntxtZoneTemperature = New EDSL.Controls.NumericTextBox()
        Me.ntxtInf = New EDSL.Controls.NumericTextBox()
        Me.ntxtVent = New EDSL.Controls.NumericTextBox()
        Me.ntxtSizeMargin = New EDSL.Controls.NumericTextBox()
        Me.ntxtRadiantProportion = New EDSL.Controls.NumericTextBox()
        Me.CmbEmitterType = New System.Windows.Forms.ComboBox()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.gbxAvailableZones = New System.Windows.Forms.GroupBox()
        Me.tvwAvailableZones = New EDSL.Controls.Tree.TreeViewAdv()
        Me.TcZones = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeIcon1 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.NodeTextBox1 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.gbxZones = New System.Windows.Forms.GroupBox()
        Me.tvwSizedZones = New EDSL.Controls.Tree.TreeViewAdv()
        Me.TcSizedZones = New EDSL.Controls.Tree.TreeColumn()
        Me.TcZoneTemp = New EDSL.Controls.Tree.TreeColumn()
        Me.TcInf = New EDSL.Controls.Tree.TreeColumn()
        Me.TcVent = New EDSL.Controls.Tree.TreeColumn()
        Me.TcSizeFactor = New EDSL.Controls.Tree.TreeColumn()
        Me.TcRadiantProp = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeIcon2 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.Zones = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ZoneTemp = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.Inf = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.Vent = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.factor = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.Rad = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.imgs = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuSetZoneSelection = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PopulateZoneSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gbxZoneSelection.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.gbxAvailableZones.SuspendLayout()
        Me.gbxZones.SuspendLayout()
        Me.mnuSetZoneSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 225.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.gbxZoneSelection, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1007, 538)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'gbxZoneSelection
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.gbxZoneSelection, 3)
        Me.gbxZoneSelection.Controls.Add(Me.TableLayoutPanel2)
        Me.gbxZoneSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxZoneSelection.Location = New System.Drawing.Point(3, 3)
        Me.gbxZoneSelection.Name = "gbxZoneSelection"
        Me.gbxZoneSelection.Size = New System.Drawing.Size(1001, 532)
        Me.gbxZoneSelection.TabIndex = 1
        Me.gbxZoneSelection.TabStop = False
        Me.gbxZoneSelection.Text = "Zone Selection "
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 6
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblFilter, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.gbxAvailableZones, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.gbxZones, 3, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.txtFilter, 1, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(995, 513)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 10
        Me.TableLayoutPanel2.SetColumnSpan(Me.TableLayoutPanel3, 6)
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 104.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.lblZoneTemp, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lblInf, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.lblVent, 3, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lblSizeMargin, 3, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.lblEmitterType, 6, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lblRadiantProportion, 6, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.btnSet, 10, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.ntxtZoneTemperature, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.ntxtInf, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.ntxtVent, 4, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.ntxtSizeMargin, 4, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.ntxtRadiantProportion, 7, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.CmbEmitterType, 7, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(989, 54)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'lblZoneTemp
        '
        Me.lblZoneTemp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblZoneTemp.AutoSize = True
        Me.lblZoneTemp.Location = New System.Drawing.Point(3, 7)
        Me.lblZoneTemp.Name = "lblZoneTemp"
        Me.lblZoneTemp.Size = New System.Drawing.Size(68, 13)
        Me.lblZoneTemp.TabIndex = 0
        Me.lblZoneTemp.Text = "Zone Temp: "
        '
        'lblInf
        '
        Me.lblInf.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblInf.AutoSize = True
        Me.lblInf.Location = New System.Drawing.Point(3, 32)
        Me.lblInf.Name = "lblInf"
        Me.lblInf.Size = New System.Drawing.Size(58, 13)
        Me.lblInf.TabIndex = 1
        Me.lblInf.Text = "Infiltration: "
        '
        'lblVent
        '
        Me.lblVent.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblVent.AutoSize = True
        Me.lblVent.Location = New System.Drawing.Point(271, 7)
        Me.lblVent.Name = "lblVent"
        Me.lblVent.Size = New System.Drawing.Size(62, 13)
        Me.lblVent.TabIndex = 2
        Me.lblVent.Text = "Ventilation: "
        '
        'lblSizeMargin
        '
        Me.lblSizeMargin.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSizeMargin.AutoSize = True
        Me.lblSizeMargin.Location = New System.Drawing.Point(271, 32)
        Me.lblSizeMargin.Name = "lblSizeMargin"
        Me.lblSizeMargin.Size = New System.Drawing.Size(66, 13)
        Me.lblSizeMargin.TabIndex = 3
        Me.lblSizeMargin.Text = "Size Factor: "
        '
        'lblEmitterType
        '
        Me.lblEmitterType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblEmitterType.AutoSize = True
        Me.lblEmitterType.Location = New System.Drawing.Point(539, 7)
        Me.lblEmitterType.Name = "lblEmitterType"
        Me.lblEmitterType.Size = New System.Drawing.Size(72, 13)
        Me.lblEmitterType.TabIndex = 4
        Me.lblEmitterType.Text = "Emitter Type: "
        '
        'lblRadiantProportion
        '
        Me.lblRadiantProportion.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblRadiantProportion.AutoSize = True
        Me.lblRadiantProportion.Location = New System.Drawing.Point(539, 32)
        Me.lblRadiantProportion.Name = "lblRadiantProportion"
        Me.lblRadiantProportion.Size = New System.Drawing.Size(101, 13)
        Me.lblRadiantProportion.TabIndex = 5
        Me.lblRadiantProportion.Text = "Radiant Proportion: "
        '
        'btnSet
        '
        Me.btnSet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSet.Location = New System.Drawing.Point(888, 3)
        Me.btnSet.Name = "btnSet"
        Me.TableLayoutPanel3.SetRowSpan(Me.btnSet, 2)
        Me.btnSet.Size = New System.Drawing.Size(98, 44)
        Me.btnSet.TabIndex = 6
        Me.btnSet.Text = "Set"
        Me.btnSet.UseVisualStyleBackColor = True
        '
        'ntxtZoneTemperature
        '
        Me.ntxtZoneTemperature.AllowDecimalSeperator = False
        Me.ntxtZoneTemperature.AllowNegativeSign = False
        Me.ntxtZoneTemperature.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ntxtZoneTemperature.Location = New System.Drawing.Point(133, 3)
        Me.ntxtZoneTemperature.Name = "ntxtZoneTemperature"
        Me.ntxtZoneTemperature.Size = New System.Drawing.Size(94, 20)
        Me.ntxtZoneTemperature.TabIndex = 7
        Me.ntxtZoneTemperature.Text = "20"
        '
        'ntxtInf
        '
        Me.ntxtInf.AllowDecimalSeperator = False
        Me.ntxtInf.AllowNegativeSign = False
        Me.ntxtInf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ntxtInf.Location = New System.Drawing.Point(133, 30)
        Me.ntxtInf.Name = "ntxtInf"
        Me.ntxtInf.Size = New System.Drawing.Size(94, 20)
        Me.ntxtInf.TabIndex = 8
        Me.ntxtInf.Text = "0.15"
        '
        'ntxtVent
        '
        Me.ntxtVent.AllowDecimalSeperator = False
        Me.ntxtVent.AllowNegativeSign = False
        Me.ntxtVent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ntxtVent.Location = New System.Drawing.Point(401, 3)
        Me.ntxtVent.Name = "ntxtVent"
        Me.ntxtVent.Size = New System.Drawing.Size(94, 20)
        Me.ntxtVent.TabIndex = 9
        Me.ntxtVent.Text = "1.05"
        '
        'ntxtSizeMargin
        '
        Me.ntxtSizeMargin.AllowDecimalSeperator = False
        Me.ntxtSizeMargin.AllowNegativeSign = False
        Me.ntxtSizeMargin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ntxtSizeMargin.Location = New System.Drawing.Point(401, 30)
        Me.ntxtSizeMargin.Name = "ntxtSizeMargin"
        Me.ntxtSizeMargin.Size = New System.Drawing.Size(94, 20)
        Me.ntxtSizeMargin.TabIndex = 10
        Me.ntxtSizeMargin.Text = "1"
        '
        'ntxtRadiantProportion
        '
        Me.ntxtRadiantProportion.AllowDecimalSeperator = False
        Me.ntxtRadiantProportion.AllowNegativeSign = False
        Me.TableLayoutPanel3.SetColumnSpan(Me.ntxtRadiantProportion, 2)
        Me.ntxtRadiantProportion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ntxtRadiantProportion.Location = New System.Drawing.Point(669, 30)
        Me.ntxtRadiantProportion.Name = "ntxtRadiantProportion"
        Me.ntxtRadiantProportion.Size = New System.Drawing.Size(213, 20)
        Me.ntxtRadiantProportion.TabIndex = 11
        '
        'CmbEmitterType
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.CmbEmitterType, 2)
        Me.CmbEmitterType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CmbEmitterType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbEmitterType.FormattingEnabled = True
        Me.CmbEmitterType.Location = New System.Drawing.Point(669, 3)
        Me.CmbEmitterType.Name = "CmbEmitterType"
        Me.CmbEmitterType.Size = New System.Drawing.Size(213, 21)
        Me.CmbEmitterType.TabIndex = 12
        '
        'lblFilter
        '
        Me.lblFilter.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(3, 66)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(63, 13)
        Me.lblFilter.TabIndex = 1
        Me.lblFilter.Text = "Zone Filter: "
        '
        'gbxAvailableZones
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.gbxAvailableZones, 3)
        Me.gbxAvailableZones.Controls.Add(Me.tvwAvailableZones)
        Me.gbxAvailableZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxAvailableZones.Location = New System.Drawing.Point(3, 88)
        Me.gbxAvailableZones.Name = "gbxAvailableZones"
        Me.gbxAvailableZones.Size = New System.Drawing.Size(404, 422)
        Me.gbxAvailableZones.TabIndex = 2
        Me.gbxAvailableZones.TabStop = False
        Me.gbxAvailableZones.Text = "Available Zones "
        '
        'tvwAvailableZones
        '
        Me.tvwAvailableZones.AllowDrop = True
        Me.tvwAvailableZones.BackColor = System.Drawing.SystemColors.Window
        Me.tvwAvailableZones.Columns.Add(Me.TcZones)
        Me.tvwAvailableZones.DefaultToolTipProvider = Nothing
        Me.tvwAvailableZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwAvailableZones.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwAvailableZones.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwAvailableZones.Location = New System.Drawing.Point(3, 16)
        Me.tvwAvailableZones.Model = Nothing
        Me.tvwAvailableZones.Name = "tvwAvailableZones"
        Me.tvwAvailableZones.NodeControls.Add(Me.NodeIcon1)
        Me.tvwAvailableZones.NodeControls.Add(Me.NodeTextBox1)
        Me.tvwAvailableZones.SelectedNode = Nothing
        Me.tvwAvailableZones.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwAvailableZones.Size = New System.Drawing.Size(398, 403)
        Me.tvwAvailableZones.TabIndex = 0
        Me.tvwAvailableZones.Text = "TreeViewAdv1"
        Me.tvwAvailableZones.UseColumns = True
        '
        'TcZones
        '
        Me.TcZones.Header = "Zones"
        Me.TcZones.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TcZones.TooltipText = Nothing
        Me.TcZones.Width = 300
        '
        'NodeIcon1
        '
        Me.NodeIcon1.DataPropertyName = "Image"
        Me.NodeIcon1.LeftMargin = 1
        Me.NodeIcon1.ParentColumn = Me.TcZones
        '
        'NodeTextBox1
        '
        Me.NodeTextBox1.DataPropertyName = "Text"
        Me.NodeTextBox1.EditEnabled = False
        Me.NodeTextBox1.IncrementalSearchEnabled = True
        Me.NodeTextBox1.LeftMargin = 3
        Me.NodeTextBox1.ParentColumn = Me.TcZones
        '
        'gbxZones
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.gbxZones, 3)
        Me.gbxZones.Controls.Add(Me.tvwSizedZones)
        Me.gbxZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbxZones.Location = New System.Drawing.Point(413, 88)
        Me.gbxZones.Name = "gbxZones"
        Me.gbxZones.Size = New System.Drawing.Size(579, 422)
        Me.gbxZones.TabIndex = 3
        Me.gbxZones.TabStop = False
        Me.gbxZones.Text = "Zones to be Sized "
        '
        'tvwSizedZones
        '
        Me.tvwSizedZones.AllowDrop = True
        Me.tvwSizedZones.BackColor = System.Drawing.SystemColors.Window
        Me.tvwSizedZones.Columns.Add(Me.TcSizedZones)
        Me.tvwSizedZones.Columns.Add(Me.TcZoneTemp)
        Me.tvwSizedZones.Columns.Add(Me.TcInf)
        Me.tvwSizedZones.Columns.Add(Me.TcVent)
        Me.tvwSizedZones.Columns.Add(Me.TcSizeFactor)
        Me.tvwSizedZones.Columns.Add(Me.TcRadiantProp)
        Me.tvwSizedZones.DefaultToolTipProvider = Nothing
        Me.tvwSizedZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwSizedZones.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwSizedZones.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwSizedZones.Location = New System.Drawing.Point(3, 16)
        Me.tvwSizedZones.Model = Nothing
        Me.tvwSizedZones.Name = "tvwSizedZones"
        Me.tvwSizedZones.NodeControls.Add(Me.NodeIcon2)
        Me.tvwSizedZones.NodeControls.Add(Me.Zones)
        Me.tvwSizedZones.NodeControls.Add(Me.ZoneTemp)
        Me.tvwSizedZones.NodeControls.Add(Me.Inf)
        Me.tvwSizedZones.NodeControls.Add(Me.Vent)
        Me.tvwSizedZones.NodeControls.Add(Me.factor)
        Me.tvwSizedZones.NodeControls.Add(Me.Rad)
        Me.tvwSizedZones.SelectedNode = Nothing
        Me.tvwSizedZones.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwSizedZones.Size = New System.Drawing.Size(573, 403)
        Me.tvwSizedZones.TabIndex = 0
        Me.tvwSizedZones.Text = "TreeViewAdv1"
        Me.tvwSizedZones.UseColumns = True
        '
        'TcSizedZones
        '
        Me.TcSizedZones.Header = "Zone"
        Me.TcSizedZones.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TcSizedZones.TooltipText = Nothing
        Me.TcSizedZones.Width = 190
        '
        'TcZoneTemp
        '
        Me.TcZoneTemp.Header = "Temperature"
        Me.TcZoneTemp.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TcZoneTemp.TooltipText = Nothing
        Me.TcZoneTemp.Width = 95
        '
        'TcInf
        '
        Me.TcInf.Header = "Infiltration"
        Me.TcInf.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TcInf.TooltipText = Nothing
        Me.TcInf.Width = 90
        '
        'TcVent
        '
        Me.TcVent.Header = "Ventilation "
        Me.TcVent.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TcVent.TooltipText = Nothing
        Me.TcVent.Width = 90
        '
        'TcSizeFactor
        '
        Me.TcSizeFactor.Header = "Size Factor"
        Me.TcSizeFactor.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TcSizeFactor.TooltipText = Nothing
        Me.TcSizeFactor.Width = 65
        '
        'TcRadiantProp
        '
        Me.TcRadiantProp.Header = "Radiant Proportion "
        Me.TcRadiantProp.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TcRadiantProp.TooltipText = Nothing
        Me.TcRadiantProp.Width = 100
        '
        'NodeIcon2
        '
        Me.NodeIcon2.DataPropertyName = "Image"
        Me.NodeIcon2.LeftMargin = 1
        Me.NodeIcon2.ParentColumn = Me.TcSizedZones
        '
        'Zones
        '
        Me.Zones.DataPropertyName = "Text"
        Me.Zones.EditEnabled = False
        Me.Zones.IncrementalSearchEnabled = True
        Me.Zones.LeftMargin = 3
        Me.Zones.ParentColumn = Me.TcSizedZones
        '
        'ZoneTemp
        '
        Me.ZoneTemp.DataPropertyName = "Temp"
        Me.ZoneTemp.EditEnabled = False
        Me.ZoneTemp.IncrementalSearchEnabled = True
        Me.ZoneTemp.LeftMargin = 3
        Me.ZoneTemp.ParentColumn = Me.TcZoneTemp
        '
        'Inf
        '
        Me.Inf.DataPropertyName = "Inf"
        Me.Inf.EditEnabled = False
        Me.Inf.IncrementalSearchEnabled = True
        Me.Inf.LeftMargin = 3
        Me.Inf.ParentColumn = Me.TcInf
        '
        'Vent
        '
        Me.Vent.DataPropertyName = "Vent"
        Me.Vent.EditEnabled = False
        Me.Vent.IncrementalSearchEnabled = True
        Me.Vent.LeftMargin = 3
        Me.Vent.ParentColumn = Me.TcVent
        '
        'factor
        '
        Me.factor.DataPropertyName = "SizeFactor"
        Me.factor.EditEnabled = False
        Me.factor.IncrementalSearchEnabled = True
        Me.factor.LeftMargin = 3
        Me.factor.ParentColumn = Me.TcSizeFactor
        '
        'Rad
        '
        Me.Rad.DataPropertyName = "RadProp"
        Me.Rad.EditEnabled = False
        Me.Rad.IncrementalSearchEnabled = True
        Me.Rad.LeftMargin = 3
        Me.Rad.ParentColumn = Me.TcRadiantProp
        '
        'txtFilter
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.txtFilter, 5)
        Me.txtFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFilter.Location = New System.Drawing.Point(133, 63)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(859, 20)
        Me.txtFilter.TabIndex = 4
        '
        'imgs
        '
        Me.imgs.ImageStream = CType(resources.GetObject("imgs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgs.TransparentColor = System.Drawing.Color.Transparent
        Me.imgs.Images.SetKeyName(0, "Zone")
        Me.imgs.Images.SetKeyName(1, "ZoneGroup")
        Me.imgs.Images.SetKeyName(2, "TBDDoc")
        '
        'mnuSetZoneSelection
        '
        Me.mnuSetZoneSelection.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PopulateZoneSelectionToolStripMenuItem})
        Me.mnuSetZoneSelection.Name = "mnuSetZoneSelection"
        Me.mnuSetZoneSelection.Size = New System.Drawing.Size(279, 26)
        '
        'PopulateZoneSelectionToolStripMenuItem
        '
        Me.PopulateZoneSelectionToolStripMenuItem.Name = "PopulateZoneSelectionToolStripMenuItem"
        Me.PopulateZoneSelectionToolStripMenuItem.Size = New System.Drawing.Size(278, 22)
        Me.PopulateZoneSelectionToolStripMenuItem.Text = "Set Zone Selection Box to These Values"
        '
        'pnlHDDZoneSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "pnlHDDZoneSetup"
        Me.Size = New System.Drawing.Size(1007, 538)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gbxZoneSelection.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.gbxAvailableZones.ResumeLayout(False)
        Me.gbxZones.ResumeLayout(False)
        Me.mnuSetZoneSelection.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents gbxZoneSelection As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblZoneTemp As System.Windows.Forms.Label
    Friend WithEvents lblInf As System.Windows.Forms.Label
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents gbxAvailableZones As System.Windows.Forms.GroupBox
    Friend WithEvents gbxZones As System.Windows.Forms.GroupBox
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents lblVent As System.Windows.Forms.Label
    Friend WithEvents lblSizeMargin As System.Windows.Forms.Label
    Friend WithEvents lblEmitterType As System.Windows.Forms.Label
    Friend WithEvents lblRadiantProportion As System.Windows.Forms.Label
    Friend WithEvents btnSet As System.Windows.Forms.Button
    Friend WithEvents ntxtZoneTemperature As EDSL.Controls.NumericTextBox
    Friend WithEvents ntxtInf As EDSL.Controls.NumericTextBox
    Friend WithEvents ntxtVent As EDSL.Controls.NumericTextBox
    Friend WithEvents ntxtSizeMargin As EDSL.Controls.NumericTextBox
    Friend WithEvents ntxtRadiantProportion As EDSL.Controls.NumericTextBox
    Friend WithEvents CmbEmitterType As System.Windows.Forms.ComboBox
    Friend WithEvents tvwAvailableZones As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents TcZones As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tvwSizedZones As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents TcSizedZones As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TcZoneTemp As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TcInf As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TcVent As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TcSizeFactor As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TcRadiantProp As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents NodeTextBox1 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeIcon1 As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents NodeIcon2 As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents Zones As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents ZoneTemp As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents Inf As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents Vent As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents factor As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents Rad As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents imgs As System.Windows.Forms.ImageList
    Friend WithEvents mnuSetZoneSelection As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PopulateZoneSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
