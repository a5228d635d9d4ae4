Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.dgvZones = New System.Windows.Forms.DataGridView()
        Me.ZoneNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Area = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Volume = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NumPeopleDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SensibleGainPerOccupantDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LatentGainPerOccupantDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AreaPerPerson = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PersonsPerArea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OccProfile = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.EquipmentSensibleGainDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EquipmentSensibleGainArea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EqSensProfile = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.EquipmentLatentGainDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EquipmentLatentGainArea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EqLatProfile = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.LightAdditionalGainDataGridTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LightLevelDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LightEfficiencyDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LightsPerArea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LightsProfile = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.FreshAirDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FreshAirACH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VentProfile = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.InfiltrationDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PollutantPerArea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PollutantPerPerson = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PollProfile = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.HeatEmitterRadProp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HeatEmitterViewCoeff = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ThermLLProfile = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.CoolEmitterRadProp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CoolEmitterViewCoeff = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ThermULProfile = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.HumProfile = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DehumProfile = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DHWPerPerson = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DHWPerArea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ignore = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.mnuZones = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoneICBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnHrlyProf = New System.Windows.Forms.Button()
        Me.btn_ThermoProf = New System.Windows.Forms.Button()
        Me.btnExcelOutput = New System.Windows.Forms.Button()
        Me.btn_HumidProf = New System.Windows.Forms.Button()
        Me.lblProg = New System.Windows.Forms.Label()
        Me.progBar = New System.Windows.Forms.ProgressBar()
        Me.checkRadPropEmit = New System.Windows.Forms.CheckBox()
        Me.checkSolarMRT = New System.Windows.Forms.CheckBox()
        Me.checkReplaceExisting = New System.Windows.Forms.CheckBox()
        Me.btnGen = New System.Windows.Forms.Button()
        Me.btnAddIC = New System.Windows.Forms.Button()
        Me.checkZeroViewCoeffs = New System.Windows.Forms.CheckBox()
        Me.btnImportAllProfs = New System.Windows.Forms.Button()
        Me.btnSaveAllProfs = New System.Windows.Forms.Button()
        Me.checkBoxSimpleSchedules = New System.Windows.Forms.CheckBox()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.bgwGenerate = New System.ComponentModel.BackgroundWorker()
        Me.dlgCSVOutput = New System.Windows.Forms.SaveFileDialog()
        Me.DataGridViewComboBoxColumn1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgvZones, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuZones.SuspendLayout()
        CType(Me.ZoneICBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 170.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.dgvZones, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnHrlyProf, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btn_ThermoProf, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnExcelOutput, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.btn_HumidProf, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProg, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.progBar, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.checkRadPropEmit, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.checkSolarMRT, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.checkReplaceExisting, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnGen, 2, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAddIC, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.checkZeroViewCoeffs, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.btnImportAllProfs, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSaveAllProfs, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.checkBoxSimpleSchedules, 1, 4)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(724, 553)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'dgvZones
        '
        Me.dgvZones.AllowUserToAddRows = False
        Me.dgvZones.AllowUserToDeleteRows = False
        Me.dgvZones.AutoGenerateColumns = False
        Me.dgvZones.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvZones.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvZones.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvZones.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ZoneNameDataGridViewTextBoxColumn, Me.Area, Me.Volume, Me.NumPeopleDataGridViewTextBoxColumn, Me.SensibleGainPerOccupantDataGridViewTextBoxColumn, Me.LatentGainPerOccupantDataGridViewTextBoxColumn, Me.AreaPerPerson, Me.PersonsPerArea, Me.OccProfile, Me.EquipmentSensibleGainDataGridViewTextBoxColumn, Me.EquipmentSensibleGainArea, Me.EqSensProfile, Me.EquipmentLatentGainDataGridViewTextBoxColumn, Me.EquipmentLatentGainArea, Me.EqLatProfile, Me.LightAdditionalGainDataGridTextBoxColumn, Me.LightLevelDataGridViewTextBoxColumn, Me.LightEfficiencyDataGridViewTextBoxColumn, Me.LightsPerArea, Me.LightsProfile, Me.FreshAirDataGridViewTextBoxColumn, Me.FreshAirACH, Me.VentProfile, Me.InfiltrationDataGridViewTextBoxColumn, Me.PollutantPerArea, Me.PollutantPerPerson, Me.PollProfile, Me.HeatEmitterRadProp, Me.HeatEmitterViewCoeff, Me.ThermLLProfile, Me.CoolEmitterRadProp, Me.CoolEmitterViewCoeff, Me.ThermULProfile, Me.HumProfile, Me.DehumProfile, Me.DHWPerPerson, Me.DHWPerArea, Me.Ignore})
        Me.TableLayoutPanel1.SetColumnSpan(Me.dgvZones, 3)
        Me.dgvZones.ContextMenuStrip = Me.mnuZones
        Me.dgvZones.DataSource = Me.ZoneICBindingSource
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvZones.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgvZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvZones.Location = New System.Drawing.Point(20, 3)
        Me.dgvZones.Margin = New System.Windows.Forms.Padding(20, 3, 20, 3)
        Me.dgvZones.Name = "dgvZones"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvZones.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvZones.Size = New System.Drawing.Size(684, 367)
        Me.dgvZones.TabIndex = 2
        '
        'ZoneNameDataGridViewTextBoxColumn
        '
        Me.ZoneNameDataGridViewTextBoxColumn.DataPropertyName = "ZoneName"
        Me.ZoneNameDataGridViewTextBoxColumn.HeaderText = "Zone"
        Me.ZoneNameDataGridViewTextBoxColumn.Name = "ZoneNameDataGridViewTextBoxColumn"
        Me.ZoneNameDataGridViewTextBoxColumn.ReadOnly = True
        '
        'Area
        '
        Me.Area.DataPropertyName = "Area"
        Me.Area.HeaderText = "Area (m²)"
        Me.Area.Name = "Area"
        Me.Area.ReadOnly = True
        '
        'Volume
        '
        Me.Volume.DataPropertyName = "Volume"
        Me.Volume.HeaderText = "Volume (m³)"
        Me.Volume.Name = "Volume"
        Me.Volume.ReadOnly = True
        '
        'NumPeopleDataGridViewTextBoxColumn
        '
        Me.NumPeopleDataGridViewTextBoxColumn.DataPropertyName = "NumPeople"
        Me.NumPeopleDataGridViewTextBoxColumn.HeaderText = "# People"
        Me.NumPeopleDataGridViewTextBoxColumn.Name = "NumPeopleDataGridViewTextBoxColumn"
        '
        'SensibleGainPerOccupantDataGridViewTextBoxColumn
        '
        Me.SensibleGainPerOccupantDataGridViewTextBoxColumn.DataPropertyName = "SensibleGainPerOccupant"
        Me.SensibleGainPerOccupantDataGridViewTextBoxColumn.HeaderText = "Sensible Gain / Occupant (W/p)"
        Me.SensibleGainPerOccupantDataGridViewTextBoxColumn.Name = "SensibleGainPerOccupantDataGridViewTextBoxColumn"
        '
        'LatentGainPerOccupantDataGridViewTextBoxColumn
        '
        Me.LatentGainPerOccupantDataGridViewTextBoxColumn.DataPropertyName = "LatentGainPerOccupant"
        Me.LatentGainPerOccupantDataGridViewTextBoxColumn.HeaderText = "Latent Gain / Occupant (W/p)"
        Me.LatentGainPerOccupantDataGridViewTextBoxColumn.Name = "LatentGainPerOccupantDataGridViewTextBoxColumn"
        '
        'AreaPerPerson
        '
        Me.AreaPerPerson.DataPropertyName = "AreaPerPerson"
        Me.AreaPerPerson.HeaderText = "AreaPerPerson"
        Me.AreaPerPerson.Name = "AreaPerPerson"
        '
        'PersonsPerArea
        '
        Me.PersonsPerArea.DataPropertyName = "PersonsPerArea"
        Me.PersonsPerArea.HeaderText = "PersonsPerArea"
        Me.PersonsPerArea.Name = "PersonsPerArea"
        '
        'OccProfile
        '
        Me.OccProfile.DataPropertyName = "OccProfile"
        Me.OccProfile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.OccProfile.HeaderText = "OccProfile"
        Me.OccProfile.Items.AddRange(New Object() {"None", "9 to 5", "8 to 6"})
        Me.OccProfile.MaxDropDownItems = 100
        Me.OccProfile.Name = "OccProfile"
        '
        'EquipmentSensibleGainDataGridViewTextBoxColumn
        '
        Me.EquipmentSensibleGainDataGridViewTextBoxColumn.DataPropertyName = "EquipmentSensibleGain"
        Me.EquipmentSensibleGainDataGridViewTextBoxColumn.HeaderText = "Equipment Sensible Gain (W)"
        Me.EquipmentSensibleGainDataGridViewTextBoxColumn.Name = "EquipmentSensibleGainDataGridViewTextBoxColumn"
        '
        'EquipmentSensibleGainArea
        '
        Me.EquipmentSensibleGainArea.DataPropertyName = "EquipmentSensibleGainArea"
        Me.EquipmentSensibleGainArea.HeaderText = "Equipment Sensible Gain (W/m²)"
        Me.EquipmentSensibleGainArea.Name = "EquipmentSensibleGainArea"
        '
        'EqSensProfile
        '
        Me.EqSensProfile.DataPropertyName = "EqSensProfile"
        Me.EqSensProfile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.EqSensProfile.HeaderText = "EqSensProfile"
        Me.EqSensProfile.Items.AddRange(New Object() {"None", "9 to 5", "8 to 6"})
        Me.EqSensProfile.Name = "EqSensProfile"
        '
        'EquipmentLatentGainDataGridViewTextBoxColumn
        '
        Me.EquipmentLatentGainDataGridViewTextBoxColumn.DataPropertyName = "EquipmentLatentGain"
        Me.EquipmentLatentGainDataGridViewTextBoxColumn.HeaderText = "Equipment Latent Gain (W)"
        Me.EquipmentLatentGainDataGridViewTextBoxColumn.Name = "EquipmentLatentGainDataGridViewTextBoxColumn"
        '
        'EquipmentLatentGainArea
        '
        Me.EquipmentLatentGainArea.DataPropertyName = "EquipmentLatentGainArea"
        Me.EquipmentLatentGainArea.HeaderText = "Equipment Latent Gain (W/m²)"
        Me.EquipmentLatentGainArea.Name = "EquipmentLatentGainArea"
        '
        'EqLatProfile
        '
        Me.EqLatProfile.DataPropertyName = "EqLatProfile"
        Me.EqLatProfile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.EqLatProfile.HeaderText = "EqLatProfile"
        Me.EqLatProfile.Items.AddRange(New Object() {"None", "9 to 5", "8 to 6"})
        Me.EqLatProfile.Name = "EqLatProfile"
        '
        'LightAdditionalGainDataGridTextBoxColumn
        '
        Me.LightAdditionalGainDataGridTextBoxColumn.DataPropertyName = "LightAdditionalGain"
        Me.LightAdditionalGainDataGridTextBoxColumn.HeaderText = "Lighting Gain (W)"
        Me.LightAdditionalGainDataGridTextBoxColumn.Name = "LightAdditionalGainDataGridTextBoxColumn"
        '
        'LightLevelDataGridViewTextBoxColumn
        '
        Me.LightLevelDataGridViewTextBoxColumn.DataPropertyName = "LightLevel"
        Me.LightLevelDataGridViewTextBoxColumn.HeaderText = "Light Level (lux)"
        Me.LightLevelDataGridViewTextBoxColumn.Name = "LightLevelDataGridViewTextBoxColumn"
        '
        'LightEfficiencyDataGridViewTextBoxColumn
        '
        Me.LightEfficiencyDataGridViewTextBoxColumn.DataPropertyName = "LightEfficiency"
        Me.LightEfficiencyDataGridViewTextBoxColumn.HeaderText = "Light Efficiency (W/m²/100lux)"
        Me.LightEfficiencyDataGridViewTextBoxColumn.Name = "LightEfficiencyDataGridViewTextBoxColumn"
        '
        'LightsPerArea
        '
        Me.LightsPerArea.DataPropertyName = "LightsPerArea"
        Me.LightsPerArea.HeaderText = "LightsPerArea"
        Me.LightsPerArea.Name = "LightsPerArea"
        '
        'LightsProfile
        '
        Me.LightsProfile.DataPropertyName = "LightsProfile"
        Me.LightsProfile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LightsProfile.HeaderText = "LightsProfile"
        Me.LightsProfile.Items.AddRange(New Object() {"None", "9 to 5", "8 to 6"})
        Me.LightsProfile.Name = "LightsProfile"
        '
        'FreshAirDataGridViewTextBoxColumn
        '
        Me.FreshAirDataGridViewTextBoxColumn.DataPropertyName = "FreshAir"
        Me.FreshAirDataGridViewTextBoxColumn.HeaderText = "Fresh Air (l/s/p)"
        Me.FreshAirDataGridViewTextBoxColumn.Name = "FreshAirDataGridViewTextBoxColumn"
        '
        'FreshAirACH
        '
        Me.FreshAirACH.DataPropertyName = "FreshAirACH"
        Me.FreshAirACH.HeaderText = "Ventilation (ach)"
        Me.FreshAirACH.Name = "FreshAirACH"
        '
        'VentProfile
        '
        Me.VentProfile.DataPropertyName = "VentProfile"
        Me.VentProfile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.VentProfile.HeaderText = "VentProfile"
        Me.VentProfile.Items.AddRange(New Object() {"None", "9 to 5", "8 to 6"})
        Me.VentProfile.Name = "VentProfile"
        '
        'InfiltrationDataGridViewTextBoxColumn
        '
        Me.InfiltrationDataGridViewTextBoxColumn.DataPropertyName = "Infiltration"
        Me.InfiltrationDataGridViewTextBoxColumn.HeaderText = "Infiltration (ach)"
        Me.InfiltrationDataGridViewTextBoxColumn.Name = "InfiltrationDataGridViewTextBoxColumn"
        '
        'PollutantPerArea
        '
        Me.PollutantPerArea.DataPropertyName = "PollutantPerArea"
        Me.PollutantPerArea.HeaderText = "Pollutant Per Area"
        Me.PollutantPerArea.Name = "PollutantPerArea"
        '
        'PollutantPerPerson
        '
        Me.PollutantPerPerson.DataPropertyName = "PollutantPerPerson"
        Me.PollutantPerPerson.HeaderText = "Pollutant Per Person"
        Me.PollutantPerPerson.Name = "PollutantPerPerson"
        '
        'PollProfile
        '
        Me.PollProfile.DataPropertyName = "PollProfile"
        Me.PollProfile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.PollProfile.HeaderText = "PollProfile"
        Me.PollProfile.Items.AddRange(New Object() {"None", "9 to 5", "8 to 6"})
        Me.PollProfile.Name = "PollProfile"
        '
        'HeatEmitterRadProp
        '
        Me.HeatEmitterRadProp.DataPropertyName = "HeatEmitterRadProp"
        Me.HeatEmitterRadProp.HeaderText = "Heating Emitter Radiant Proportion"
        Me.HeatEmitterRadProp.Name = "HeatEmitterRadProp"
        Me.HeatEmitterRadProp.Visible = False
        '
        'HeatEmitterViewCoeff
        '
        Me.HeatEmitterViewCoeff.DataPropertyName = "HeatEmitterViewCoeff"
        Me.HeatEmitterViewCoeff.HeaderText = "Heating Emitter View Coefficient"
        Me.HeatEmitterViewCoeff.Name = "HeatEmitterViewCoeff"
        Me.HeatEmitterViewCoeff.Visible = False
        '
        'ThermLLProfile
        '
        Me.ThermLLProfile.DataPropertyName = "ThermLLProfile"
        Me.ThermLLProfile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ThermLLProfile.HeaderText = "ThermLLProfile"
        Me.ThermLLProfile.Name = "ThermLLProfile"
        '
        'CoolEmitterRadProp
        '
        Me.CoolEmitterRadProp.DataPropertyName = "CoolEmitterRadProp"
        Me.CoolEmitterRadProp.HeaderText = "Cooling Emitter Radiant Proportion"
        Me.CoolEmitterRadProp.Name = "CoolEmitterRadProp"
        Me.CoolEmitterRadProp.Visible = False
        '
        'CoolEmitterViewCoeff
        '
        Me.CoolEmitterViewCoeff.DataPropertyName = "CoolEmitterViewCoeff"
        Me.CoolEmitterViewCoeff.HeaderText = "Cooling Emitter View Coefficient"
        Me.CoolEmitterViewCoeff.Name = "CoolEmitterViewCoeff"
        Me.CoolEmitterViewCoeff.Visible = False
        '
        'ThermULProfile
        '
        Me.ThermULProfile.DataPropertyName = "ThermULProfile"
        Me.ThermULProfile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ThermULProfile.HeaderText = "ThermULProfile"
        Me.ThermULProfile.Name = "ThermULProfile"
        '
        'HumProfile
        '
        Me.HumProfile.DataPropertyName = "HumProfile"
        Me.HumProfile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HumProfile.HeaderText = "HumProfile"
        Me.HumProfile.Name = "HumProfile"
        '
        'DehumProfile
        '
        Me.DehumProfile.DataPropertyName = "DehumProfile"
        Me.DehumProfile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.DehumProfile.HeaderText = "DehumProfile"
        Me.DehumProfile.Name = "DehumProfile"
        '
        'DHWPerPerson
        '
        Me.DHWPerPerson.DataPropertyName = "DHWPerPerson"
        Me.DHWPerPerson.HeaderText = "DHWPerPerson"
        Me.DHWPerPerson.Name = "DHWPerPerson"
        '
        'DHWPerArea
        '
        Me.DHWPerArea.DataPropertyName = "DHWPerArea"
        Me.DHWPerArea.HeaderText = "DHWPerArea"
        Me.DHWPerArea.Name = "DHWPerArea"
        '
        'Ignore
        '
        Me.Ignore.DataPropertyName = "Ignore"
        Me.Ignore.FalseValue = "False"
        Me.Ignore.HeaderText = "Skip"
        Me.Ignore.IndeterminateValue = "Error"
        Me.Ignore.Name = "Ignore"
        Me.Ignore.TrueValue = "True"
        '
        'mnuZones
        '
        Me.mnuZones.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem})
        Me.mnuZones.Name = "mnuZones"
        Me.mnuZones.Size = New System.Drawing.Size(140, 48)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = CType(resources.GetObject("CopyToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Image = CType(resources.GetObject("PasteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'ZoneICBindingSource
        '
        Me.ZoneICBindingSource.DataSource = GetType(ICGenTool.ZoneIC)
        '
        'btnHrlyProf
        '
        Me.btnHrlyProf.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHrlyProf.Location = New System.Drawing.Point(557, 376)
        Me.btnHrlyProf.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.btnHrlyProf.Name = "btnHrlyProf"
        Me.btnHrlyProf.Size = New System.Drawing.Size(147, 24)
        Me.btnHrlyProf.TabIndex = 11
        Me.btnHrlyProf.Text = "Gain Profiles"
        Me.btnHrlyProf.UseVisualStyleBackColor = True
        '
        'btn_ThermoProf
        '
        Me.btn_ThermoProf.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_ThermoProf.Location = New System.Drawing.Point(557, 406)
        Me.btn_ThermoProf.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.btn_ThermoProf.Name = "btn_ThermoProf"
        Me.btn_ThermoProf.Size = New System.Drawing.Size(147, 24)
        Me.btn_ThermoProf.TabIndex = 12
        Me.btn_ThermoProf.Text = "Thermostat Profiles"
        Me.btn_ThermoProf.UseVisualStyleBackColor = True
        '
        'btnExcelOutput
        '
        Me.btnExcelOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExcelOutput.Location = New System.Drawing.Point(557, 466)
        Me.btnExcelOutput.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.btnExcelOutput.Name = "btnExcelOutput"
        Me.btnExcelOutput.Size = New System.Drawing.Size(147, 24)
        Me.btnExcelOutput.TabIndex = 9
        Me.btnExcelOutput.Text = "CSV Output"
        Me.btnExcelOutput.UseVisualStyleBackColor = True
        '
        'btn_HumidProf
        '
        Me.btn_HumidProf.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_HumidProf.Location = New System.Drawing.Point(557, 436)
        Me.btn_HumidProf.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.btn_HumidProf.Name = "btn_HumidProf"
        Me.btn_HumidProf.Size = New System.Drawing.Size(147, 24)
        Me.btn_HumidProf.TabIndex = 13
        Me.btn_HumidProf.Text = "Humidistat Profiles"
        Me.btn_HumidProf.UseVisualStyleBackColor = True
        '
        'lblProg
        '
        Me.lblProg.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProg.AutoSize = True
        Me.lblProg.Location = New System.Drawing.Point(20, 531)
        Me.lblProg.Margin = New System.Windows.Forms.Padding(20, 0, 20, 0)
        Me.lblProg.Name = "lblProg"
        Me.lblProg.Size = New System.Drawing.Size(237, 13)
        Me.lblProg.TabIndex = 4
        Me.lblProg.Text = "[Progress]"
        '
        'progBar
        '
        Me.progBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.progBar, 2)
        Me.progBar.Location = New System.Drawing.Point(20, 501)
        Me.progBar.Margin = New System.Windows.Forms.Padding(20, 3, 20, 3)
        Me.progBar.Name = "progBar"
        Me.progBar.Size = New System.Drawing.Size(514, 14)
        Me.progBar.TabIndex = 3
        '
        'checkRadPropEmit
        '
        Me.checkRadPropEmit.AutoSize = True
        Me.checkRadPropEmit.Location = New System.Drawing.Point(20, 466)
        Me.checkRadPropEmit.Margin = New System.Windows.Forms.Padding(20, 3, 20, 3)
        Me.checkRadPropEmit.Name = "checkRadPropEmit"
        Me.checkRadPropEmit.Size = New System.Drawing.Size(207, 17)
        Me.checkRadPropEmit.TabIndex = 10
        Me.checkRadPropEmit.Text = "Specify Radiant Proportion for Emitters"
        Me.checkRadPropEmit.UseVisualStyleBackColor = True
        '
        'checkSolarMRT
        '
        Me.checkSolarMRT.AutoSize = True
        Me.checkSolarMRT.Location = New System.Drawing.Point(20, 436)
        Me.checkSolarMRT.Margin = New System.Windows.Forms.Padding(20, 3, 20, 3)
        Me.checkSolarMRT.Name = "checkSolarMRT"
        Me.checkSolarMRT.Size = New System.Drawing.Size(126, 17)
        Me.checkSolarMRT.TabIndex = 5
        Me.checkSolarMRT.Text = "Include Solar in MRT"
        Me.checkSolarMRT.UseVisualStyleBackColor = True
        '
        'checkReplaceExisting
        '
        Me.checkReplaceExisting.AutoSize = True
        Me.checkReplaceExisting.Location = New System.Drawing.Point(20, 406)
        Me.checkReplaceExisting.Margin = New System.Windows.Forms.Padding(20, 3, 20, 3)
        Me.checkReplaceExisting.Name = "checkReplaceExisting"
        Me.checkReplaceExisting.Size = New System.Drawing.Size(178, 17)
        Me.checkReplaceExisting.TabIndex = 8
        Me.checkReplaceExisting.Text = "Replace existing IC assignments"
        Me.checkReplaceExisting.UseVisualStyleBackColor = True
        '
        'btnGen
        '
        Me.btnGen.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGen.Location = New System.Drawing.Point(557, 526)
        Me.btnGen.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.btnGen.Name = "btnGen"
        Me.btnGen.Size = New System.Drawing.Size(147, 24)
        Me.btnGen.TabIndex = 1
        Me.btnGen.Text = "Generate"
        Me.btnGen.UseVisualStyleBackColor = True
        '
        'btnAddIC
        '
        Me.btnAddIC.Location = New System.Drawing.Point(20, 376)
        Me.btnAddIC.Margin = New System.Windows.Forms.Padding(20, 3, 20, 3)
        Me.btnAddIC.Name = "btnAddIC"
        Me.btnAddIC.Size = New System.Drawing.Size(147, 24)
        Me.btnAddIC.TabIndex = 14
        Me.btnAddIC.Text = "Add New IC"
        Me.btnAddIC.UseVisualStyleBackColor = True
        '
        'checkZeroViewCoeffs
        '
        Me.checkZeroViewCoeffs.AutoSize = True
        Me.checkZeroViewCoeffs.Location = New System.Drawing.Point(280, 436)
        Me.checkZeroViewCoeffs.Name = "checkZeroViewCoeffs"
        Me.checkZeroViewCoeffs.Size = New System.Drawing.Size(188, 17)
        Me.checkZeroViewCoeffs.TabIndex = 15
        Me.checkZeroViewCoeffs.Text = "Set Gain View Coefficients to Zero"
        Me.checkZeroViewCoeffs.UseVisualStyleBackColor = True
        '
        'btnImportAllProfs
        '
        Me.btnImportAllProfs.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnImportAllProfs.Location = New System.Drawing.Point(342, 376)
        Me.btnImportAllProfs.Name = "btnImportAllProfs"
        Me.btnImportAllProfs.Size = New System.Drawing.Size(147, 24)
        Me.btnImportAllProfs.TabIndex = 16
        Me.btnImportAllProfs.Text = "Import all Profiles"
        Me.btnImportAllProfs.UseVisualStyleBackColor = True
        '
        'btnSaveAllProfs
        '
        Me.btnSaveAllProfs.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnSaveAllProfs.Location = New System.Drawing.Point(342, 406)
        Me.btnSaveAllProfs.Name = "btnSaveAllProfs"
        Me.btnSaveAllProfs.Size = New System.Drawing.Size(147, 24)
        Me.btnSaveAllProfs.TabIndex = 17
        Me.btnSaveAllProfs.Text = "Save all Profiles"
        Me.btnSaveAllProfs.UseVisualStyleBackColor = True
        '
        'checkBoxSimpleSchedules
        '
        Me.checkBoxSimpleSchedules.AutoSize = True
        Me.checkBoxSimpleSchedules.Location = New System.Drawing.Point(280, 466)
        Me.checkBoxSimpleSchedules.Name = "checkBoxSimpleSchedules"
        Me.checkBoxSimpleSchedules.Size = New System.Drawing.Size(196, 17)
        Me.checkBoxSimpleSchedules.TabIndex = 18
        Me.checkBoxSimpleSchedules.Text = "Create Schedules for Simple Profiles"
        Me.checkBoxSimpleSchedules.UseVisualStyleBackColor = True
        '
        'dlgOpen
        '
        Me.dlgOpen.DefaultExt = "tbd"
        Me.dlgOpen.Filter = "Tas Building Simulator Files (*.tbd)|*.tbd"
        Me.dlgOpen.Title = "Select File for which to Generate Internal Conditions"
        '
        'bgwGenerate
        '
        Me.bgwGenerate.WorkerReportsProgress = True
        '
        'dlgCSVOutput
        '
        '
        'DataGridViewComboBoxColumn1
        '
        Me.DataGridViewComboBoxColumn1.DataPropertyName = "OccProfile"
        Me.DataGridViewComboBoxColumn1.HeaderText = "OccProfile"
        Me.DataGridViewComboBoxColumn1.Name = "DataGridViewComboBoxColumn1"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(724, 553)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(500, 450)
        Me.Name = "frmMain"
        Me.Text = "Internal Condition Generation Tool"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.dgvZones, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuZones.ResumeLayout(False)
        CType(Me.ZoneICBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
