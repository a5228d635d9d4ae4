<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMain
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
		Me.btnExcelOutput = New System.Windows.Forms.Button()
		Me.btnApply = New System.Windows.Forms.Button()
		Me.dgvMain = New System.Windows.Forms.DataGridView()
		Me.menumenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
		Me.CopyItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.PasteItem = New System.Windows.Forms.ToolStripMenuItem()
		Me.ClsLCTICBindingSource = New System.Windows.Forms.BindingSource(Me.components)
		Me.dlgTBDOpen = New System.Windows.Forms.OpenFileDialog()
		Me.dlgCSVOutput = New System.Windows.Forms.SaveFileDialog()
		Me.NameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.ControlTypeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
		Me.CalculationMethodDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
		Me.MinIlluminanceDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.TargetIlluminanceDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.EfficacyDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.AreaCutOffDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.PIRFactorDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.MaintenanceFactorDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.MaxGainDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.MinGainDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.EfficiencyDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.TimerClockDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
		Me.MinPercentageGainDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.DisplayLightingGainDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.ParasiticPowerDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.UnoccupiedGainDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.SkipDataGridViewCheckBoxColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
		Me.DetailButton = New System.Windows.Forms.DataGridViewButtonColumn()
		CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.menumenu.SuspendLayout()
		CType(Me.ClsLCTICBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'btnExcelOutput
		'
		Me.btnExcelOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.btnExcelOutput.Location = New System.Drawing.Point(12, 311)
		Me.btnExcelOutput.Name = "btnExcelOutput"
		Me.btnExcelOutput.Size = New System.Drawing.Size(104, 23)
		Me.btnExcelOutput.TabIndex = 3
		Me.btnExcelOutput.Text = "CSV Export"
		Me.btnExcelOutput.UseVisualStyleBackColor = True
		'
		'btnApply
		'
		Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnApply.Location = New System.Drawing.Point(568, 311)
		Me.btnApply.Name = "btnApply"
		Me.btnApply.Size = New System.Drawing.Size(104, 23)
		Me.btnApply.TabIndex = 4
		Me.btnApply.Text = "Apply to TBD"
		Me.btnApply.UseVisualStyleBackColor = True
		'
		'dgvMain
		'
		Me.dgvMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dgvMain.AutoGenerateColumns = False
		Me.dgvMain.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
		Me.dgvMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgvMain.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameDataGridViewTextBoxColumn, Me.ControlTypeDataGridViewTextBoxColumn, Me.CalculationMethodDataGridViewTextBoxColumn, Me.MinIlluminanceDataGridViewTextBoxColumn, Me.TargetIlluminanceDataGridViewTextBoxColumn, Me.EfficacyDataGridViewTextBoxColumn, Me.AreaCutOffDataGridViewTextBoxColumn, Me.PIRFactorDataGridViewTextBoxColumn, Me.MaintenanceFactorDataGridViewTextBoxColumn, Me.MaxGainDataGridViewTextBoxColumn, Me.MinGainDataGridViewTextBoxColumn, Me.EfficiencyDataGridViewTextBoxColumn, Me.TimerClockDataGridViewCheckBoxColumn, Me.MinPercentageGainDataGridViewTextBoxColumn, Me.DisplayLightingGainDataGridViewTextBoxColumn, Me.ParasiticPowerDataGridViewTextBoxColumn, Me.UnoccupiedGainDataGridViewTextBoxColumn, Me.SkipDataGridViewCheckBoxColumn, Me.DetailButton})
		Me.dgvMain.ContextMenuStrip = Me.menumenu
		Me.dgvMain.DataSource = Me.ClsLCTICBindingSource
		Me.dgvMain.Location = New System.Drawing.Point(12, 12)
		Me.dgvMain.Name = "dgvMain"
		Me.dgvMain.Size = New System.Drawing.Size(660, 284)
		Me.dgvMain.TabIndex = 6
		'
		'menumenu
		'
		Me.menumenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyItem, Me.PasteItem})
		Me.menumenu.Name = "menumenu"
		Me.menumenu.Size = New System.Drawing.Size(145, 48)
		'
		'CopyItem
		'
		Me.CopyItem.Name = "CopyItem"
		Me.CopyItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
		Me.CopyItem.Size = New System.Drawing.Size(144, 22)
		Me.CopyItem.Text = "Copy"
		'
		'PasteItem
		'
		Me.PasteItem.Name = "PasteItem"
		Me.PasteItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
		Me.PasteItem.Size = New System.Drawing.Size(144, 22)
		Me.PasteItem.Text = "Paste"
		'
		'ClsLCTICBindingSource
		'
		Me.ClsLCTICBindingSource.DataSource = GetType(LightingControlTool.clsLCTIC)
		'
		'NameDataGridViewTextBoxColumn
		'
		Me.NameDataGridViewTextBoxColumn.DataPropertyName = "Name"
		Me.NameDataGridViewTextBoxColumn.Frozen = True
		Me.NameDataGridViewTextBoxColumn.HeaderText = "Name"
		Me.NameDataGridViewTextBoxColumn.Name = "NameDataGridViewTextBoxColumn"
		Me.NameDataGridViewTextBoxColumn.ReadOnly = True
		'
		'ControlTypeDataGridViewTextBoxColumn
		'
		Me.ControlTypeDataGridViewTextBoxColumn.DataPropertyName = "ControlType"
		Me.ControlTypeDataGridViewTextBoxColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.ControlTypeDataGridViewTextBoxColumn.HeaderText = "ControlType"
		Me.ControlTypeDataGridViewTextBoxColumn.Name = "ControlTypeDataGridViewTextBoxColumn"
		Me.ControlTypeDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.ControlTypeDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
		'
		'CalculationMethodDataGridViewTextBoxColumn
		'
		Me.CalculationMethodDataGridViewTextBoxColumn.DataPropertyName = "CalculationMethod"
		Me.CalculationMethodDataGridViewTextBoxColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
		Me.CalculationMethodDataGridViewTextBoxColumn.HeaderText = "CalculationMethod"
		Me.CalculationMethodDataGridViewTextBoxColumn.Name = "CalculationMethodDataGridViewTextBoxColumn"
		Me.CalculationMethodDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.CalculationMethodDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
		'
		'MinIlluminanceDataGridViewTextBoxColumn
		'
		Me.MinIlluminanceDataGridViewTextBoxColumn.DataPropertyName = "MinIlluminance"
		Me.MinIlluminanceDataGridViewTextBoxColumn.HeaderText = "MinIlluminance"
		Me.MinIlluminanceDataGridViewTextBoxColumn.Name = "MinIlluminanceDataGridViewTextBoxColumn"
		Me.MinIlluminanceDataGridViewTextBoxColumn.Width = 70
		'
		'TargetIlluminanceDataGridViewTextBoxColumn
		'
		Me.TargetIlluminanceDataGridViewTextBoxColumn.DataPropertyName = "TargetIlluminance"
		Me.TargetIlluminanceDataGridViewTextBoxColumn.HeaderText = "TargetIlluminance"
		Me.TargetIlluminanceDataGridViewTextBoxColumn.Name = "TargetIlluminanceDataGridViewTextBoxColumn"
		Me.TargetIlluminanceDataGridViewTextBoxColumn.Width = 70
		'
		'EfficacyDataGridViewTextBoxColumn
		'
		Me.EfficacyDataGridViewTextBoxColumn.DataPropertyName = "Efficacy"
		Me.EfficacyDataGridViewTextBoxColumn.HeaderText = "Efficacy"
		Me.EfficacyDataGridViewTextBoxColumn.Name = "EfficacyDataGridViewTextBoxColumn"
		Me.EfficacyDataGridViewTextBoxColumn.Width = 70
		'
		'AreaCutOffDataGridViewTextBoxColumn
		'
		Me.AreaCutOffDataGridViewTextBoxColumn.DataPropertyName = "AreaCutOff"
		Me.AreaCutOffDataGridViewTextBoxColumn.HeaderText = "AreaCutOff"
		Me.AreaCutOffDataGridViewTextBoxColumn.Name = "AreaCutOffDataGridViewTextBoxColumn"
		Me.AreaCutOffDataGridViewTextBoxColumn.Width = 70
		'
		'PIRFactorDataGridViewTextBoxColumn
		'
		Me.PIRFactorDataGridViewTextBoxColumn.DataPropertyName = "PIRFactor"
		Me.PIRFactorDataGridViewTextBoxColumn.HeaderText = "PIRFactor"
		Me.PIRFactorDataGridViewTextBoxColumn.Name = "PIRFactorDataGridViewTextBoxColumn"
		Me.PIRFactorDataGridViewTextBoxColumn.Width = 70
		'
		'MaintenanceFactorDataGridViewTextBoxColumn
		'
		Me.MaintenanceFactorDataGridViewTextBoxColumn.DataPropertyName = "MaintenanceFactor"
		Me.MaintenanceFactorDataGridViewTextBoxColumn.HeaderText = "MaintenanceFactor"
		Me.MaintenanceFactorDataGridViewTextBoxColumn.Name = "MaintenanceFactorDataGridViewTextBoxColumn"
		Me.MaintenanceFactorDataGridViewTextBoxColumn.Width = 70
		'
		'MaxGainDataGridViewTextBoxColumn
		'
		Me.MaxGainDataGridViewTextBoxColumn.DataPropertyName = "MaxGain"
		Me.MaxGainDataGridViewTextBoxColumn.HeaderText = "MaxGain"
		Me.MaxGainDataGridViewTextBoxColumn.Name = "MaxGainDataGridViewTextBoxColumn"
		Me.MaxGainDataGridViewTextBoxColumn.Width = 70
		'
		'MinGainDataGridViewTextBoxColumn
		'
		Me.MinGainDataGridViewTextBoxColumn.DataPropertyName = "MinGain"
		Me.MinGainDataGridViewTextBoxColumn.HeaderText = "MinGain"
		Me.MinGainDataGridViewTextBoxColumn.Name = "MinGainDataGridViewTextBoxColumn"
		Me.MinGainDataGridViewTextBoxColumn.Width = 70
		'
		'EfficiencyDataGridViewTextBoxColumn
		'
		Me.EfficiencyDataGridViewTextBoxColumn.DataPropertyName = "Efficiency"
		Me.EfficiencyDataGridViewTextBoxColumn.HeaderText = "Efficiency"
		Me.EfficiencyDataGridViewTextBoxColumn.Name = "EfficiencyDataGridViewTextBoxColumn"
		Me.EfficiencyDataGridViewTextBoxColumn.Width = 70
		'
		'TimerClockDataGridViewCheckBoxColumn
		'
		Me.TimerClockDataGridViewCheckBoxColumn.DataPropertyName = "TimerClock"
		Me.TimerClockDataGridViewCheckBoxColumn.HeaderText = "TimerClock"
		Me.TimerClockDataGridViewCheckBoxColumn.Name = "TimerClockDataGridViewCheckBoxColumn"
		Me.TimerClockDataGridViewCheckBoxColumn.Width = 70
		'
		'MinPercentageGainDataGridViewTextBoxColumn
		'
		Me.MinPercentageGainDataGridViewTextBoxColumn.DataPropertyName = "MinPercentageGain"
		Me.MinPercentageGainDataGridViewTextBoxColumn.HeaderText = "MinPercentageGain"
		Me.MinPercentageGainDataGridViewTextBoxColumn.Name = "MinPercentageGainDataGridViewTextBoxColumn"
		Me.MinPercentageGainDataGridViewTextBoxColumn.Width = 70
		'
		'DisplayLightingGainDataGridViewTextBoxColumn
		'
		Me.DisplayLightingGainDataGridViewTextBoxColumn.DataPropertyName = "DisplayLightingGain"
		Me.DisplayLightingGainDataGridViewTextBoxColumn.HeaderText = "DisplayLightingGain"
		Me.DisplayLightingGainDataGridViewTextBoxColumn.Name = "DisplayLightingGainDataGridViewTextBoxColumn"
		Me.DisplayLightingGainDataGridViewTextBoxColumn.Width = 70
		'
		'ParasiticPowerDataGridViewTextBoxColumn
		'
		Me.ParasiticPowerDataGridViewTextBoxColumn.DataPropertyName = "ParasiticPower"
		Me.ParasiticPowerDataGridViewTextBoxColumn.HeaderText = "ParasiticPower"
		Me.ParasiticPowerDataGridViewTextBoxColumn.Name = "ParasiticPowerDataGridViewTextBoxColumn"
		Me.ParasiticPowerDataGridViewTextBoxColumn.Width = 70
		'
		'UnoccupiedGainDataGridViewTextBoxColumn
		'
		Me.UnoccupiedGainDataGridViewTextBoxColumn.DataPropertyName = "UnoccupiedGain"
		Me.UnoccupiedGainDataGridViewTextBoxColumn.HeaderText = "UnoccupiedGain"
		Me.UnoccupiedGainDataGridViewTextBoxColumn.Name = "UnoccupiedGainDataGridViewTextBoxColumn"
		Me.UnoccupiedGainDataGridViewTextBoxColumn.Width = 70
		'
		'SkipDataGridViewCheckBoxColumn
		'
		Me.SkipDataGridViewCheckBoxColumn.DataPropertyName = "Skip"
		Me.SkipDataGridViewCheckBoxColumn.HeaderText = "Skip"
		Me.SkipDataGridViewCheckBoxColumn.Name = "SkipDataGridViewCheckBoxColumn"
		Me.SkipDataGridViewCheckBoxColumn.Width = 70
		'
		'DetailButton
		'
		Me.DetailButton.HeaderText = "DetailButton"
		Me.DetailButton.Name = "DetailButton"
		Me.DetailButton.ReadOnly = True
		Me.DetailButton.Text = "Details"
		Me.DetailButton.Width = 70
		'
		'frmMain
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(684, 346)
		Me.Controls.Add(Me.dgvMain)
		Me.Controls.Add(Me.btnApply)
		Me.Controls.Add(Me.btnExcelOutput)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "frmMain"
		Me.Text = "frmMain"
		CType(Me.dgvMain, System.ComponentModel.ISupportInitialize).EndInit()
		Me.menumenu.ResumeLayout(False)
		CType(Me.ClsLCTICBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents btnExcelOutput As Button
	Friend WithEvents btnApply As Button
	Friend WithEvents dgvMain As DataGridView
	Friend WithEvents ClsLCTICBindingSource As BindingSource
	Friend WithEvents ScheduleDataGridViewTextBoxColumn As DataGridViewComboBoxColumn
	Friend WithEvents dlgTBDOpen As OpenFileDialog
	Friend WithEvents dlgCSVOutput As SaveFileDialog
	Friend WithEvents menumenu As ContextMenuStrip
	Friend WithEvents CopyItem As ToolStripMenuItem
	Friend WithEvents PasteItem As ToolStripMenuItem
	Friend WithEvents NameDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents ControlTypeDataGridViewTextBoxColumn As DataGridViewComboBoxColumn
	Friend WithEvents CalculationMethodDataGridViewTextBoxColumn As DataGridViewComboBoxColumn
	Friend WithEvents MinIlluminanceDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents TargetIlluminanceDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents EfficacyDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents AreaCutOffDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents PIRFactorDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents MaintenanceFactorDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents MaxGainDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents MinGainDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents EfficiencyDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents TimerClockDataGridViewCheckBoxColumn As DataGridViewCheckBoxColumn
	Friend WithEvents MinPercentageGainDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents DisplayLightingGainDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents ParasiticPowerDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents UnoccupiedGainDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
	Friend WithEvents SkipDataGridViewCheckBoxColumn As DataGridViewCheckBoxColumn
	Friend WithEvents DetailButton As DataGridViewButtonColumn
End Class
