<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formPlant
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formPlant))
        Me.dataGridPlant = New System.Windows.Forms.DataGridView()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnComplete = New System.Windows.Forms.Button()
        Me.btnApplyAll = New System.Windows.Forms.Button()
        Me.comboRegs = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.columnName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.columnType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.columnServedArea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.columnRegsVersion = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.columnHeatType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.columnLargeArea = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.columnHeatCap = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.columnASHPType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.columnCoolCap = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.columnIdenticalUnits = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.columnHeatEff = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.columnCoolEff = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dataGridPlant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dataGridPlant
        '
        Me.dataGridPlant.AllowUserToAddRows = False
        Me.dataGridPlant.AllowUserToDeleteRows = False
        Me.dataGridPlant.AllowUserToResizeRows = False
        Me.dataGridPlant.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dataGridPlant.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataGridPlant.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.columnName, Me.columnType, Me.columnServedArea, Me.columnRegsVersion, Me.columnHeatType, Me.columnLargeArea, Me.columnHeatCap, Me.columnASHPType, Me.columnCoolCap, Me.columnIdenticalUnits, Me.columnHeatEff, Me.columnCoolEff})
        Me.TableLayoutPanel1.SetColumnSpan(Me.dataGridPlant, 3)
        Me.dataGridPlant.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dataGridPlant.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dataGridPlant.Location = New System.Drawing.Point(3, 42)
        Me.dataGridPlant.Name = "dataGridPlant"
        Me.dataGridPlant.RowHeadersVisible = False
        Me.dataGridPlant.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dataGridPlant.Size = New System.Drawing.Size(908, 347)
        Me.dataGridPlant.TabIndex = 0
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Location = New System.Drawing.Point(29, 413)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(157, 33)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Text = "Exit and Discard Changes"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnComplete
        '
        Me.btnComplete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnComplete.Location = New System.Drawing.Point(797, 413)
        Me.btnComplete.Name = "btnComplete"
        Me.btnComplete.Size = New System.Drawing.Size(120, 33)
        Me.btnComplete.TabIndex = 2
        Me.btnComplete.Text = "Apply"
        Me.btnComplete.UseVisualStyleBackColor = True
        '
        'btnApplyAll
        '
        Me.btnApplyAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnApplyAll.Location = New System.Drawing.Point(3, 3)
        Me.btnApplyAll.Name = "btnApplyAll"
        Me.btnApplyAll.Size = New System.Drawing.Size(120, 33)
        Me.btnApplyAll.TabIndex = 3
        Me.btnApplyAll.Text = "Apply to All"
        Me.btnApplyAll.UseVisualStyleBackColor = True
        '
        'comboRegs
        '
        Me.comboRegs.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.comboRegs.FormattingEnabled = True
        Me.comboRegs.Location = New System.Drawing.Point(129, 7)
        Me.comboRegs.Name = "comboRegs"
        Me.comboRegs.Size = New System.Drawing.Size(165, 24)
        Me.comboRegs.TabIndex = 4
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.dataGridPlant, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.comboRegs, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnApplyAll, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(15, 15)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(914, 392)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'columnName
        '
        Me.columnName.DataPropertyName = "Name"
        Me.columnName.HeaderText = "Component Name"
        Me.columnName.Name = "columnName"
        Me.columnName.ReadOnly = True
        '
        'columnType
        '
        Me.columnType.DataPropertyName = "TypeDisplay"
        Me.columnType.HeaderText = "Type"
        Me.columnType.Name = "columnType"
        Me.columnType.ReadOnly = True
        '
        'columnServedArea
        '
        Me.columnServedArea.DataPropertyName = "AreaDisplay"
        Me.columnServedArea.HeaderText = "Served Area"
        Me.columnServedArea.Name = "columnServedArea"
        Me.columnServedArea.ReadOnly = True
        '
        'columnRegsVersion
        '
        Me.columnRegsVersion.DataPropertyName = "RegsDisplay"
        Me.columnRegsVersion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.columnRegsVersion.HeaderText = "Regs Version"
        Me.columnRegsVersion.Name = "columnRegsVersion"
        '
        'columnHeatType
        '
        Me.columnHeatType.AutoComplete = False
        Me.columnHeatType.DataPropertyName = "FuelDisplay"
        Me.columnHeatType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.columnHeatType.HeaderText = "Heating Type"
        Me.columnHeatType.Name = "columnHeatType"
        '
        'columnLargeArea
        '
        Me.columnLargeArea.DataPropertyName = "LargeArea"
        Me.columnLargeArea.HeaderText = "Large Area"
        Me.columnLargeArea.Name = "columnLargeArea"
        '
        'columnHeatCap
        '
        Me.columnHeatCap.DataPropertyName = "HeatingCapacityDisplay"
        Me.columnHeatCap.HeaderText = "Heating Capacity"
        Me.columnHeatCap.Name = "columnHeatCap"
        Me.columnHeatCap.ReadOnly = True
        '
        'columnASHPType
        '
        Me.columnASHPType.DataPropertyName = "ASHPTypeDisplay"
        Me.columnASHPType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.columnASHPType.HeaderText = "ASHP Type"
        Me.columnASHPType.Name = "columnASHPType"
        '
        'columnCoolCap
        '
        Me.columnCoolCap.DataPropertyName = "CoolingCapacityDisplay"
        Me.columnCoolCap.HeaderText = "Cooling Capacity"
        Me.columnCoolCap.Name = "columnCoolCap"
        Me.columnCoolCap.ReadOnly = True
        '
        'columnIdenticalUnits
        '
        Me.columnIdenticalUnits.DataPropertyName = "IdenticalUnitsDisplay"
        Me.columnIdenticalUnits.HeaderText = "# Identical Units"
        Me.columnIdenticalUnits.Name = "columnIdenticalUnits"
        Me.columnIdenticalUnits.ReadOnly = True
        '
        'columnHeatEff
        '
        Me.columnHeatEff.DataPropertyName = "HeatingEfficiencyDisplay"
        Me.columnHeatEff.HeaderText = "Heating Efficiency"
        Me.columnHeatEff.Name = "columnHeatEff"
        Me.columnHeatEff.ReadOnly = True
        '
        'columnCoolEff
        '
        Me.columnCoolEff.DataPropertyName = "CoolingEfficiencyDisplay"
        Me.columnCoolEff.HeaderText = "Cooling Efficiency"
        Me.columnCoolEff.Name = "columnCoolEff"
        Me.columnCoolEff.ReadOnly = True
        '
        'formPlant
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(944, 473)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.btnComplete)
        Me.Controls.Add(Me.btnExit)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(450, 300)
        Me.Name = "formPlant"
        Me.Padding = New System.Windows.Forms.Padding(15)
        Me.ShowInTaskbar = False
        Me.Text = "form3"
        Me.TopMost = True
        CType(Me.dataGridPlant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dataGridPlant As Windows.Forms.DataGridView
    Friend WithEvents btnExit As Windows.Forms.Button
    Friend WithEvents btnComplete As Windows.Forms.Button
    Friend WithEvents btnApplyAll As Windows.Forms.Button
    Friend WithEvents comboRegs As Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel1 As Windows.Forms.TableLayoutPanel
    Friend WithEvents columnName As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents columnType As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents columnServedArea As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents columnRegsVersion As Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents columnHeatType As Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents columnLargeArea As Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents columnHeatCap As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents columnASHPType As Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents columnCoolCap As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents columnIdenticalUnits As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents columnHeatEff As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents columnCoolEff As Windows.Forms.DataGridViewTextBoxColumn
End Class
