<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlASHRAEWeatherSetup
    Inherits pnlBase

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
        Me.grpHeatingData = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.tvwHeatingConditions = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcDesignCondition = New EDSL.Controls.Tree.TreeColumn()
        Me.tcDrybulb = New EDSL.Controls.Tree.TreeColumn()
        Me.tcWindSpeed = New EDSL.Controls.Tree.TreeColumn()
        Me.tcWindDirection = New EDSL.Controls.Tree.TreeColumn()
        Me.nodeDesignConditionType = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeDrybulb = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeWindSpeed = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeWindDirection = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.grpCoolingData = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.tvwCoolingConditions = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcDesignCondition2 = New EDSL.Controls.Tree.TreeColumn()
        Me.tcDrybulb2 = New EDSL.Controls.Tree.TreeColumn()
        Me.tcWetbulb2 = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCoiDrybulbRange = New EDSL.Controls.Tree.TreeColumn()
        Me.tcCoiWetBulbRage = New EDSL.Controls.Tree.TreeColumn()
        Me.tcTaub = New EDSL.Controls.Tree.TreeColumn()
        Me.tcTauD = New EDSL.Controls.Tree.TreeColumn()
        Me.tcWindSpeed2 = New EDSL.Controls.Tree.TreeColumn()
        Me.tcWindDirection2 = New EDSL.Controls.Tree.TreeColumn()
        Me.nodeDesignCondition = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeDrybulb2 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeWetbulb2 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeDrybulbRange = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeWetbulbRange = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeTauB = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeTauD = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeWindSpeed2 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeWindDirection2 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.PegoASHARECDDWeather = New Gigasoft.ProEssentials.Pego()
        Me.grpSelectLocation = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtDatabaseFilepath = New System.Windows.Forms.TextBox()
        Me.btnOpenDatabase = New System.Windows.Forms.Button()
        Me.lblDatabaseFilepath = New System.Windows.Forms.Label()
        Me.MapBox1 = New SharpMap.Forms.MapBox()
        Me.lblWeatherStation = New System.Windows.Forms.Label()
        Me.cbxWeatherStations = New System.Windows.Forms.ComboBox()
        Me.tstMapBox = New System.Windows.Forms.ToolStrip()
        Me.btnSelect = New System.Windows.Forms.ToolStripButton()
        Me.btnPan = New System.Windows.Forms.ToolStripButton()
        Me.btnZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.btnZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.lblLatitude = New System.Windows.Forms.Label()
        Me.ntxtLat = New EDSL.Controls.NumericTextBox()
        Me.lblLongitude = New System.Windows.Forms.Label()
        Me.ntxtLong = New EDSL.Controls.NumericTextBox()
        Me.OpenFileDialogDB = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpgWeatherStation = New System.Windows.Forms.TabPage()
        Me.tpgHeatingConditions = New System.Windows.Forms.TabPage()
        Me.tpgCoolingConditions = New System.Windows.Forms.TabPage()
        Me.grpHeatingData.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.grpCoolingData.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.grpSelectLocation.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.tstMapBox.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpgWeatherStation.SuspendLayout()
        Me.tpgHeatingConditions.SuspendLayout()
        Me.tpgCoolingConditions.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpHeatingData
        '
        Me.grpHeatingData.Controls.Add(Me.TableLayoutPanel2)
        Me.grpHeatingData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpHeatingData.Location = New System.Drawing.Point(3, 3)
        Me.grpHeatingData.Name = "grpHeatingData"
        Me.grpHeatingData.Size = New System.Drawing.Size(698, 487)
        Me.grpHeatingData.TabIndex = 0
        Me.grpHeatingData.TabStop = False
        Me.grpHeatingData.Text = "Heating Design Conditions"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.tvwHeatingConditions, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 478.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(692, 468)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'tvwHeatingConditions
        '
        Me.tvwHeatingConditions.BackColor = System.Drawing.SystemColors.Window
        Me.tvwHeatingConditions.Columns.Add(Me.tcDesignCondition)
        Me.tvwHeatingConditions.Columns.Add(Me.tcDrybulb)
        Me.tvwHeatingConditions.Columns.Add(Me.tcWindSpeed)
        Me.tvwHeatingConditions.Columns.Add(Me.tcWindDirection)
        Me.TableLayoutPanel2.SetColumnSpan(Me.tvwHeatingConditions, 2)
        Me.tvwHeatingConditions.DefaultToolTipProvider = Nothing
        Me.tvwHeatingConditions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwHeatingConditions.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwHeatingConditions.FullRowSelect = True
        Me.tvwHeatingConditions.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwHeatingConditions.Location = New System.Drawing.Point(3, 3)
        Me.tvwHeatingConditions.Model = Nothing
        Me.tvwHeatingConditions.Name = "tvwHeatingConditions"
        Me.tvwHeatingConditions.NodeControls.Add(Me.nodeDesignConditionType)
        Me.tvwHeatingConditions.NodeControls.Add(Me.nodeDrybulb)
        Me.tvwHeatingConditions.NodeControls.Add(Me.nodeWindSpeed)
        Me.tvwHeatingConditions.NodeControls.Add(Me.nodeWindDirection)
        Me.tvwHeatingConditions.SelectedNode = Nothing
        Me.tvwHeatingConditions.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwHeatingConditions.Size = New System.Drawing.Size(686, 462)
        Me.tvwHeatingConditions.TabIndex = 0
        Me.tvwHeatingConditions.Text = "tvwHeatingConditions"
        Me.tvwHeatingConditions.UseColumns = True
        '
        'tcDesignCondition
        '
        Me.tcDesignCondition.Header = "Design Condition"
        Me.tcDesignCondition.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDesignCondition.TooltipText = Nothing
        Me.tcDesignCondition.Width = 150
        '
        'tcDrybulb
        '
        Me.tcDrybulb.Header = "Drybulb"
        Me.tcDrybulb.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDrybulb.TooltipText = Nothing
        Me.tcDrybulb.Width = 75
        '
        'tcWindSpeed
        '
        Me.tcWindSpeed.Header = "Wind Speed"
        Me.tcWindSpeed.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcWindSpeed.TooltipText = Nothing
        Me.tcWindSpeed.Width = 100
        '
        'tcWindDirection
        '
        Me.tcWindDirection.Header = "Wind Direction"
        Me.tcWindDirection.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcWindDirection.TooltipText = Nothing
        Me.tcWindDirection.Width = 100
        '
        'nodeDesignConditionType
        '
        Me.nodeDesignConditionType.DataPropertyName = "DesignCondition"
        Me.nodeDesignConditionType.EditEnabled = False
        Me.nodeDesignConditionType.IncrementalSearchEnabled = True
        Me.nodeDesignConditionType.LeftMargin = 3
        Me.nodeDesignConditionType.ParentColumn = Me.tcDesignCondition
        '
        'nodeDrybulb
        '
        Me.nodeDrybulb.DataPropertyName = "DryBulb"
        Me.nodeDrybulb.EditEnabled = False
        Me.nodeDrybulb.IncrementalSearchEnabled = True
        Me.nodeDrybulb.LeftMargin = 3
        Me.nodeDrybulb.ParentColumn = Me.tcDrybulb
        '
        'nodeWindSpeed
        '
        Me.nodeWindSpeed.DataPropertyName = "WindSpeed"
        Me.nodeWindSpeed.EditEnabled = False
        Me.nodeWindSpeed.IncrementalSearchEnabled = True
        Me.nodeWindSpeed.LeftMargin = 3
        Me.nodeWindSpeed.ParentColumn = Me.tcWindSpeed
        '
        'nodeWindDirection
        '
        Me.nodeWindDirection.DataPropertyName = "WindDirection"
        Me.nodeWindDirection.EditEnabled = False
        Me.nodeWindDirection.IncrementalSearchEnabled = True
        Me.nodeWindDirection.LeftMargin = 3
        Me.nodeWindDirection.ParentColumn = Me.tcWindDirection
        '
        'grpCoolingData
        '
        Me.grpCoolingData.Controls.Add(Me.TableLayoutPanel3)
        Me.grpCoolingData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpCoolingData.Location = New System.Drawing.Point(3, 3)
        Me.grpCoolingData.Name = "grpCoolingData"
        Me.grpCoolingData.Size = New System.Drawing.Size(698, 487)
        Me.grpCoolingData.TabIndex = 1
        Me.grpCoolingData.TabStop = False
        Me.grpCoolingData.Text = "Cooling Design Conditions"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.tvwCoolingConditions, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.PegoASHARECDDWeather, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(692, 468)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'tvwCoolingConditions
        '
        Me.tvwCoolingConditions.BackColor = System.Drawing.SystemColors.Window
        Me.tvwCoolingConditions.Columns.Add(Me.tcDesignCondition2)
        Me.tvwCoolingConditions.Columns.Add(Me.tcDrybulb2)
        Me.tvwCoolingConditions.Columns.Add(Me.tcWetbulb2)
        Me.tvwCoolingConditions.Columns.Add(Me.tcCoiDrybulbRange)
        Me.tvwCoolingConditions.Columns.Add(Me.tcCoiWetBulbRage)
        Me.tvwCoolingConditions.Columns.Add(Me.tcTaub)
        Me.tvwCoolingConditions.Columns.Add(Me.tcTauD)
        Me.tvwCoolingConditions.Columns.Add(Me.tcWindSpeed2)
        Me.tvwCoolingConditions.Columns.Add(Me.tcWindDirection2)
        Me.TableLayoutPanel3.SetColumnSpan(Me.tvwCoolingConditions, 2)
        Me.tvwCoolingConditions.DefaultToolTipProvider = Nothing
        Me.tvwCoolingConditions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwCoolingConditions.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwCoolingConditions.FullRowSelect = True
        Me.tvwCoolingConditions.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwCoolingConditions.Location = New System.Drawing.Point(3, 307)
        Me.tvwCoolingConditions.Model = Nothing
        Me.tvwCoolingConditions.Name = "tvwCoolingConditions"
        Me.tvwCoolingConditions.NodeControls.Add(Me.nodeDesignCondition)
        Me.tvwCoolingConditions.NodeControls.Add(Me.nodeDrybulb2)
        Me.tvwCoolingConditions.NodeControls.Add(Me.nodeWetbulb2)
        Me.tvwCoolingConditions.NodeControls.Add(Me.nodeDrybulbRange)
        Me.tvwCoolingConditions.NodeControls.Add(Me.nodeWetbulbRange)
        Me.tvwCoolingConditions.NodeControls.Add(Me.nodeTauB)
        Me.tvwCoolingConditions.NodeControls.Add(Me.nodeTauD)
        Me.tvwCoolingConditions.NodeControls.Add(Me.nodeWindSpeed2)
        Me.tvwCoolingConditions.NodeControls.Add(Me.nodeWindDirection2)
        Me.tvwCoolingConditions.SelectedNode = Nothing
        Me.tvwCoolingConditions.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwCoolingConditions.Size = New System.Drawing.Size(686, 158)
        Me.tvwCoolingConditions.TabIndex = 0
        Me.tvwCoolingConditions.Text = "tvwCoolingConditions"
        Me.tvwCoolingConditions.UseColumns = True
        '
        'tcDesignCondition2
        '
        Me.tcDesignCondition2.Header = "Design Condition"
        Me.tcDesignCondition2.Sortable = True
        Me.tcDesignCondition2.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDesignCondition2.TooltipText = Nothing
        Me.tcDesignCondition2.Width = 150
        '
        'tcDrybulb2
        '
        Me.tcDrybulb2.Header = "Drybulb"
        Me.tcDrybulb2.Sortable = True
        Me.tcDrybulb2.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDrybulb2.TooltipText = Nothing
        Me.tcDrybulb2.Width = 90
        '
        'tcWetbulb2
        '
        Me.tcWetbulb2.Header = "Wetbulb"
        Me.tcWetbulb2.Sortable = True
        Me.tcWetbulb2.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcWetbulb2.TooltipText = Nothing
        Me.tcWetbulb2.Width = 90
        '
        'tcCoiDrybulbRange
        '
        Me.tcCoiDrybulbRange.Header = "Coincident Drybulb Range"
        Me.tcCoiDrybulbRange.Sortable = True
        Me.tcCoiDrybulbRange.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCoiDrybulbRange.TooltipText = Nothing
        Me.tcCoiDrybulbRange.Width = 175
        '
        'tcCoiWetBulbRage
        '
        Me.tcCoiWetBulbRage.Header = "Coincident Wetbulb Range"
        Me.tcCoiWetBulbRage.Sortable = True
        Me.tcCoiWetBulbRage.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcCoiWetBulbRage.TooltipText = Nothing
        Me.tcCoiWetBulbRage.Width = 175
        '
        'tcTaub
        '
        Me.tcTaub.Header = "TauB"
        Me.tcTaub.Sortable = True
        Me.tcTaub.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcTaub.TooltipText = Nothing
        Me.tcTaub.Width = 55
        '
        'tcTauD
        '
        Me.tcTauD.Header = "TauD"
        Me.tcTauD.Sortable = True
        Me.tcTauD.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcTauD.TooltipText = Nothing
        Me.tcTauD.Width = 55
        '
        'tcWindSpeed2
        '
        Me.tcWindSpeed2.Header = "Wind Speed"
        Me.tcWindSpeed2.Sortable = True
        Me.tcWindSpeed2.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcWindSpeed2.TooltipText = Nothing
        Me.tcWindSpeed2.Width = 125
        '
        'tcWindDirection2
        '
        Me.tcWindDirection2.Header = "Wind Direction"
        Me.tcWindDirection2.Sortable = True
        Me.tcWindDirection2.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcWindDirection2.TooltipText = Nothing
        Me.tcWindDirection2.Width = 125
        '
        'nodeDesignCondition
        '
        Me.nodeDesignCondition.DataPropertyName = "DesignCondition"
        Me.nodeDesignCondition.EditEnabled = False
        Me.nodeDesignCondition.IncrementalSearchEnabled = True
        Me.nodeDesignCondition.LeftMargin = 3
        Me.nodeDesignCondition.ParentColumn = Me.tcDesignCondition2
        '
        'nodeDrybulb2
        '
        Me.nodeDrybulb2.DataPropertyName = "DryBulb"
        Me.nodeDrybulb2.EditEnabled = False
        Me.nodeDrybulb2.IncrementalSearchEnabled = True
        Me.nodeDrybulb2.LeftMargin = 3
        Me.nodeDrybulb2.ParentColumn = Me.tcDrybulb2
        '
        'nodeWetbulb2
        '
        Me.nodeWetbulb2.DataPropertyName = "Wetbulb"
        Me.nodeWetbulb2.EditEnabled = False
        Me.nodeWetbulb2.IncrementalSearchEnabled = True
        Me.nodeWetbulb2.LeftMargin = 3
        Me.nodeWetbulb2.ParentColumn = Me.tcWetbulb2
        '
        'nodeDrybulbRange
        '
        Me.nodeDrybulbRange.DataPropertyName = "MeanCoincidentDryBulbRange"
        Me.nodeDrybulbRange.EditEnabled = False
        Me.nodeDrybulbRange.IncrementalSearchEnabled = True
        Me.nodeDrybulbRange.LeftMargin = 3
        Me.nodeDrybulbRange.ParentColumn = Me.tcCoiDrybulbRange
        '
        'nodeWetbulbRange
        '
        Me.nodeWetbulbRange.DataPropertyName = "MeanCoincidentWetBulbRange"
        Me.nodeWetbulbRange.EditEnabled = False
        Me.nodeWetbulbRange.IncrementalSearchEnabled = True
        Me.nodeWetbulbRange.LeftMargin = 3
        Me.nodeWetbulbRange.ParentColumn = Me.tcCoiWetBulbRage
        '
        'nodeTauB
        '
        Me.nodeTauB.DataPropertyName = "TauB"
        Me.nodeTauB.EditEnabled = False
        Me.nodeTauB.IncrementalSearchEnabled = True
        Me.nodeTauB.LeftMargin = 3
        Me.nodeTauB.ParentColumn = Me.tcTaub
        '
        'nodeTauD
        '
        Me.nodeTauD.DataPropertyName = "TauD"
        Me.nodeTauD.EditEnabled = False
        Me.nodeTauD.IncrementalSearchEnabled = True
        Me.nodeTauD.LeftMargin = 3
        Me.nodeTauD.ParentColumn = Me.tcTauD
        '
        'nodeWindSpeed2
        '
        Me.nodeWindSpeed2.DataPropertyName = "WindSpeed"
        Me.nodeWindSpeed2.EditEnabled = False
        Me.nodeWindSpeed2.IncrementalSearchEnabled = True
        Me.nodeWindSpeed2.LeftMargin = 3
        Me.nodeWindSpeed2.ParentColumn = Me.tcWindSpeed2
        '
        'nodeWindDirection2
        '
        Me.nodeWindDirection2.DataPropertyName = "WindDirection"
        Me.nodeWindDirection2.EditEnabled = False
        Me.nodeWindDirection2.IncrementalSearchEnabled = True
        Me.nodeWindDirection2.LeftMargin = 3
        Me.nodeWindDirection2.ParentColumn = Me.tcWindDirection2
        '
        'PegoASHARECDDWeather
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.PegoASHARECDDWeather, 2)
        Me.PegoASHARECDDWeather.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PegoASHARECDDWeather.Location = New System.Drawing.Point(3, 3)
        Me.PegoASHARECDDWeather.Name = "PegoASHARECDDWeather"
        Me.PegoASHARECDDWeather.Size = New System.Drawing.Size(686, 298)
        Me.PegoASHARECDDWeather.TabIndex = 1
        Me.PegoASHARECDDWeather.Text = "Pego1"
        '
        'grpSelectLocation
        '
        Me.grpSelectLocation.Controls.Add(Me.TableLayoutPanel4)
        Me.grpSelectLocation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpSelectLocation.Location = New System.Drawing.Point(3, 3)
        Me.grpSelectLocation.Name = "grpSelectLocation"
        Me.grpSelectLocation.Size = New System.Drawing.Size(698, 487)
        Me.grpSelectLocation.TabIndex = 2
        Me.grpSelectLocation.TabStop = False
        Me.grpSelectLocation.Text = "Select Weather Station"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 8
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.txtDatabaseFilepath, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.btnOpenDatabase, 7, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.lblDatabaseFilepath, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.MapBox1, 0, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.lblWeatherStation, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.cbxWeatherStations, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.tstMapBox, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.lblLatitude, 1, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.ntxtLat, 2, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.lblLongitude, 4, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.ntxtLong, 5, 2)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 4
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(692, 468)
        Me.TableLayoutPanel4.TabIndex = 0
        '
        'txtDatabaseFilepath
        '
        Me.TableLayoutPanel4.SetColumnSpan(Me.txtDatabaseFilepath, 6)
        Me.txtDatabaseFilepath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDatabaseFilepath.Location = New System.Drawing.Point(203, 3)
        Me.txtDatabaseFilepath.Name = "txtDatabaseFilepath"
        Me.txtDatabaseFilepath.ReadOnly = True
        Me.txtDatabaseFilepath.Size = New System.Drawing.Size(456, 20)
        Me.txtDatabaseFilepath.TabIndex = 6
        '
        'btnOpenDatabase
        '
        Me.btnOpenDatabase.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnOpenDatabase.Location = New System.Drawing.Point(665, 3)
        Me.btnOpenDatabase.Name = "btnOpenDatabase"
        Me.btnOpenDatabase.Size = New System.Drawing.Size(24, 20)
        Me.btnOpenDatabase.TabIndex = 8
        Me.btnOpenDatabase.Text = "..."
        Me.btnOpenDatabase.UseVisualStyleBackColor = True
        '
        'lblDatabaseFilepath
        '
        Me.lblDatabaseFilepath.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblDatabaseFilepath.AutoSize = True
        Me.lblDatabaseFilepath.Location = New System.Drawing.Point(101, 6)
        Me.lblDatabaseFilepath.Name = "lblDatabaseFilepath"
        Me.lblDatabaseFilepath.Size = New System.Drawing.Size(96, 13)
        Me.lblDatabaseFilepath.TabIndex = 7
        Me.lblDatabaseFilepath.Text = "Database Filepath:"
        '
        'MapBox1
        '
        Me.MapBox1.ActiveTool = SharpMap.Forms.MapBox.Tools.None
        Me.MapBox1.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel4.SetColumnSpan(Me.MapBox1, 8)
        Me.MapBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.MapBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MapBox1.FineZoomFactor = 10.0R
        Me.MapBox1.Location = New System.Drawing.Point(3, 81)
        Me.MapBox1.MapQueryMode = SharpMap.Forms.MapBox.MapQueryType.LayerByIndex
        Me.MapBox1.Name = "MapBox1"
        Me.MapBox1.QueryGrowFactor = 5.0!
        Me.MapBox1.QueryLayerIndex = 0
        Me.MapBox1.SelectionBackColor = System.Drawing.Color.FromArgb(210, 244, 244, 244)
        Me.MapBox1.SelectionForeColor = System.Drawing.Color.FromArgb(244, 244, 244)
        Me.MapBox1.ShowProgressUpdate = False
        Me.MapBox1.Size = New System.Drawing.Size(686, 384)
        Me.MapBox1.TabIndex = 9
        Me.MapBox1.Text = "MapBox1"
        Me.MapBox1.WheelZoomMagnitude = -2.0R
        '
        'lblWeatherStation
        '
        Me.lblWeatherStation.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblWeatherStation.AutoSize = True
        Me.lblWeatherStation.Location = New System.Drawing.Point(65, 32)
        Me.lblWeatherStation.Name = "lblWeatherStation"
        Me.lblWeatherStation.Size = New System.Drawing.Size(132, 13)
        Me.lblWeatherStation.TabIndex = 4
        Me.lblWeatherStation.Text = "Nearest Weather Stations:"
        '
        'cbxWeatherStations
        '
        Me.TableLayoutPanel4.SetColumnSpan(Me.cbxWeatherStations, 6)
        Me.cbxWeatherStations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cbxWeatherStations.DropDownHeight = 350
        Me.cbxWeatherStations.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxWeatherStations.Enabled = False
        Me.cbxWeatherStations.FormattingEnabled = True
        Me.cbxWeatherStations.IntegralHeight = False
        Me.cbxWeatherStations.Location = New System.Drawing.Point(203, 29)
        Me.cbxWeatherStations.Name = "cbxWeatherStations"
        Me.cbxWeatherStations.Size = New System.Drawing.Size(456, 21)
        Me.cbxWeatherStations.TabIndex = 5
        '
        'tstMapBox
        '
        Me.tstMapBox.BackColor = System.Drawing.Color.White
        Me.tstMapBox.Dock = System.Windows.Forms.DockStyle.None
        Me.tstMapBox.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSelect, Me.btnPan, Me.btnZoomIn, Me.btnZoomOut})
        Me.tstMapBox.Location = New System.Drawing.Point(0, 52)
        Me.tstMapBox.Name = "tstMapBox"
        Me.tstMapBox.Size = New System.Drawing.Size(104, 25)
        Me.tstMapBox.TabIndex = 10
        Me.tstMapBox.Text = "ToolStrip1"
        '
        'btnSelect
        '
        Me.btnSelect.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSelect.Image = My.Resources.Resources.cursor
        Me.btnSelect.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(23, 22)
        Me.btnSelect.Text = "Select (Shift)"
        '
        'btnPan
        '
        Me.btnPan.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPan.Image = My.Resources.Resources.arrow_nsew
        Me.btnPan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPan.Name = "btnPan"
        Me.btnPan.Size = New System.Drawing.Size(23, 22)
        Me.btnPan.Text = "Pan (Ctrl)"
        '
        'btnZoomIn
        '
        Me.btnZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnZoomIn.Image = My.Resources.Resources.zoom_in
        Me.btnZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.btnZoomIn.Text = "Zoom In"
        '
        'btnZoomOut
        '
        Me.btnZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnZoomOut.Image = My.Resources.Resources.zoom_out
        Me.btnZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.btnZoomOut.Text = "Zoom Out"
        '
        'lblLatitude
        '
        Me.lblLatitude.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblLatitude.AutoSize = True
        Me.lblLatitude.Location = New System.Drawing.Point(258, 58)
        Me.lblLatitude.Name = "lblLatitude"
        Me.lblLatitude.Size = New System.Drawing.Size(45, 13)
        Me.lblLatitude.TabIndex = 0
        Me.lblLatitude.Text = "Latitude"
        '
        'ntxtLat
        '
        Me.ntxtLat.AllowDecimalSeperator = False
        Me.ntxtLat.AllowNegativeSign = False
        Me.ntxtLat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ntxtLat.Enabled = False
        Me.ntxtLat.Location = New System.Drawing.Point(309, 55)
        Me.ntxtLat.Name = "ntxtLat"
        Me.ntxtLat.ReadOnly = True
        Me.ntxtLat.Size = New System.Drawing.Size(44, 20)
        Me.ntxtLat.TabIndex = 2
        '
        'lblLongitude
        '
        Me.lblLongitude.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblLongitude.AutoSize = True
        Me.lblLongitude.Location = New System.Drawing.Point(449, 58)
        Me.lblLongitude.Name = "lblLongitude"
        Me.lblLongitude.Size = New System.Drawing.Size(54, 13)
        Me.lblLongitude.TabIndex = 1
        Me.lblLongitude.Text = "Longitude"
        '
        'ntxtLong
        '
        Me.ntxtLong.AllowDecimalSeperator = False
        Me.ntxtLong.AllowNegativeSign = False
        Me.ntxtLong.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ntxtLong.Enabled = False
        Me.ntxtLong.Location = New System.Drawing.Point(509, 55)
        Me.ntxtLong.Name = "ntxtLong"
        Me.ntxtLong.ReadOnly = True
        Me.ntxtLong.Size = New System.Drawing.Size(44, 20)
        Me.ntxtLong.TabIndex = 3
        '
        'OpenFileDialogDB
        '
        Me.OpenFileDialogDB.FileName = "OpenFileDialog1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpgWeatherStation)
        Me.TabControl1.Controls.Add(Me.tpgHeatingConditions)
        Me.TabControl1.Controls.Add(Me.tpgCoolingConditions)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(712, 519)
        Me.TabControl1.TabIndex = 1
        '
        'tpgWeatherStation
        '
        Me.tpgWeatherStation.Controls.Add(Me.grpSelectLocation)
        Me.tpgWeatherStation.Location = New System.Drawing.Point(4, 22)
        Me.tpgWeatherStation.Name = "tpgWeatherStation"
        Me.tpgWeatherStation.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgWeatherStation.Size = New System.Drawing.Size(704, 493)
        Me.tpgWeatherStation.TabIndex = 0
        Me.tpgWeatherStation.Text = "Weather Station"
        Me.tpgWeatherStation.UseVisualStyleBackColor = True
        '
        'tpgHeatingConditions
        '
        Me.tpgHeatingConditions.Controls.Add(Me.grpHeatingData)
        Me.tpgHeatingConditions.Location = New System.Drawing.Point(4, 22)
        Me.tpgHeatingConditions.Name = "tpgHeatingConditions"
        Me.tpgHeatingConditions.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgHeatingConditions.Size = New System.Drawing.Size(704, 493)
        Me.tpgHeatingConditions.TabIndex = 1
        Me.tpgHeatingConditions.Text = "Heating Conditions"
        Me.tpgHeatingConditions.UseVisualStyleBackColor = True
        '
        'tpgCoolingConditions
        '
        Me.tpgCoolingConditions.Controls.Add(Me.grpCoolingData)
        Me.tpgCoolingConditions.Location = New System.Drawing.Point(4, 22)
        Me.tpgCoolingConditions.Name = "tpgCoolingConditions"
        Me.tpgCoolingConditions.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgCoolingConditions.Size = New System.Drawing.Size(704, 493)
        Me.tpgCoolingConditions.TabIndex = 2
        Me.tpgCoolingConditions.Text = "Cooling Conditions"
        Me.tpgCoolingConditions.UseVisualStyleBackColor = True
        '
        'pnlASHRAEWeatherSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "pnlASHRAEWeatherSetup"
        Me.Size = New System.Drawing.Size(712, 519)
        Me.grpHeatingData.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.grpCoolingData.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.grpSelectLocation.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.tstMapBox.ResumeLayout(False)
        Me.tstMapBox.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tpgWeatherStation.ResumeLayout(False)
        Me.tpgHeatingConditions.ResumeLayout(False)
        Me.tpgCoolingConditions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpHeatingData As GroupBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents grpCoolingData As GroupBox
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents grpSelectLocation As GroupBox
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents lblLatitude As Label
    Friend WithEvents lblLongitude As Label
    Friend WithEvents ntxtLat As EDSL.Controls.NumericTextBox
    Friend WithEvents ntxtLong As EDSL.Controls.NumericTextBox
    Friend WithEvents lblWeatherStation As Label
    Friend WithEvents cbxWeatherStations As ComboBox
    Friend WithEvents txtDatabaseFilepath As TextBox
    Friend WithEvents lblDatabaseFilepath As Label
    Friend WithEvents btnOpenDatabase As Button
    Friend WithEvents OpenFileDialogDB As OpenFileDialog
    Friend WithEvents tvwHeatingConditions As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tvwCoolingConditions As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcDesignCondition As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcDrybulb As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcWindSpeed As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcWindDirection As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodeDesignConditionType As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeDrybulb As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeWindSpeed As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeWindDirection As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcDesignCondition2 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcDrybulb2 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcWetbulb2 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCoiDrybulbRange As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcCoiWetBulbRage As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcTaub As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcTauD As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcWindSpeed2 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcWindDirection2 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodeDesignCondition As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeDrybulb2 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeWetbulb2 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeDrybulbRange As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeWetbulbRange As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeTauB As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeTauD As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeWindSpeed2 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeWindDirection2 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents tpgWeatherStation As TabPage
    Friend WithEvents tpgHeatingConditions As TabPage
    Friend WithEvents tpgCoolingConditions As TabPage
    Friend WithEvents PegoASHARECDDWeather As Gigasoft.ProEssentials.Pego
    Friend WithEvents MapBox1 As SharpMap.Forms.MapBox
    Friend WithEvents tstMapBox As ToolStrip
    Friend WithEvents btnPan As ToolStripButton
    Friend WithEvents btnSelect As ToolStripButton
    Friend WithEvents btnZoomIn As ToolStripButton
    Friend WithEvents btnZoomOut As ToolStripButton
End Class
