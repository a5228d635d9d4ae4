<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlFans
    Inherits System.Windows.Forms.UserControl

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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.datagridSys = New System.Windows.Forms.DataGridView()
        Me.headerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.headerNoFans = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.headerAshraeType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.headerOption = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.headerEffMethod = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.headerPressureDrop = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.headerDesignFlow = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.headerHP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.headerEfficiency = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.headerSFP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.headerTotFanPower = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnApplyAll = New System.Windows.Forms.Button()
        Me.comboGlobalHP = New System.Windows.Forms.ComboBox()
        Me.comboGlobalFanEff = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        CType(Me.datagridSys, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'datagridSys
        '
        Me.datagridSys.AllowUserToAddRows = False
        Me.datagridSys.AllowUserToDeleteRows = False
        Me.datagridSys.AllowUserToResizeRows = False
        Me.datagridSys.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.datagridSys.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.datagridSys.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.datagridSys.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.headerName, Me.headerNoFans, Me.headerAshraeType, Me.headerOption, Me.headerEffMethod, Me.headerPressureDrop, Me.headerDesignFlow, Me.headerHP, Me.headerEfficiency, Me.headerSFP, Me.headerTotFanPower})
        Me.TableLayoutPanel1.SetColumnSpan(Me.datagridSys, 4)
        Me.datagridSys.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.datagridSys.Location = New System.Drawing.Point(4, 53)
        Me.datagridSys.Margin = New System.Windows.Forms.Padding(4)
        Me.datagridSys.Name = "datagridSys"
        Me.datagridSys.RowHeadersVisible = False
        Me.datagridSys.RowTemplate.Height = 24
        Me.datagridSys.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.datagridSys.Size = New System.Drawing.Size(917, 258)
        Me.datagridSys.TabIndex = 4
        '
        'headerName
        '
        Me.headerName.DataPropertyName = "Name"
        Me.headerName.HeaderText = "System Name"
        Me.headerName.Name = "headerName"
        Me.headerName.ReadOnly = True
        '
        'headerNoFans
        '
        Me.headerNoFans.DataPropertyName = "NoFansDisplay"
        Me.headerNoFans.HeaderText = "Number of Fans"
        Me.headerNoFans.Name = "headerNoFans"
        Me.headerNoFans.ReadOnly = True
        '
        'headerAshraeType
        '
        Me.headerAshraeType.DataPropertyName = "TypeDisplay"
        Me.headerAshraeType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.headerAshraeType.HeaderText = "Baseline System Type"
        Me.headerAshraeType.Name = "headerAshraeType"
        Me.headerAshraeType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.headerAshraeType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'headerOption
        '
        Me.headerOption.DataPropertyName = "OptDisplay"
        Me.headerOption.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.headerOption.HeaderText = "Fan Horsepower Method"
        Me.headerOption.Name = "headerOption"
        Me.headerOption.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'headerEffMethod
        '
        Me.headerEffMethod.DataPropertyName = "FanEffMethodDisplay"
        Me.headerEffMethod.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.headerEffMethod.HeaderText = "Fan Efficiency Method"
        Me.headerEffMethod.Name = "headerEffMethod"
        '
        'headerPressureDrop
        '
        Me.headerPressureDrop.DataPropertyName = "PDA"
        Me.headerPressureDrop.HeaderText = "Pressure Drop Adjustment"
        Me.headerPressureDrop.Name = "headerPressureDrop"
        '
        'headerDesignFlow
        '
        Me.headerDesignFlow.DataPropertyName = "DAFDisplay"
        DataGridViewCellStyle1.Format = "n2"
        Me.headerDesignFlow.DefaultCellStyle = DataGridViewCellStyle1
        Me.headerDesignFlow.HeaderText = "Design Air Flow"
        Me.headerDesignFlow.Name = "headerDesignFlow"
        Me.headerDesignFlow.ReadOnly = True
        '
        'headerHP
        '
        Me.headerHP.DataPropertyName = "HP"
        DataGridViewCellStyle2.Format = "N2"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.headerHP.DefaultCellStyle = DataGridViewCellStyle2
        Me.headerHP.HeaderText = "Horsepower"
        Me.headerHP.Name = "headerHP"
        Me.headerHP.ReadOnly = True
        '
        'headerEfficiency
        '
        Me.headerEfficiency.DataPropertyName = "Eff"
        DataGridViewCellStyle3.Format = "n1"
        Me.headerEfficiency.DefaultCellStyle = DataGridViewCellStyle3
        Me.headerEfficiency.HeaderText = "Efficiency"
        Me.headerEfficiency.Name = "headerEfficiency"
        Me.headerEfficiency.ReadOnly = True
        '
        'headerSFP
        '
        Me.headerSFP.DataPropertyName = "SFPDisplay"
        DataGridViewCellStyle4.Format = "n3"
        Me.headerSFP.DefaultCellStyle = DataGridViewCellStyle4
        Me.headerSFP.HeaderText = "System SFP"
        Me.headerSFP.Name = "headerSFP"
        Me.headerSFP.ReadOnly = True
        '
        'headerTotFanPower
        '
        Me.headerTotFanPower.DataPropertyName = "TotalFanPowerDisplay"
        Me.headerTotFanPower.HeaderText = "Total Fan Power"
        Me.headerTotFanPower.Name = "headerTotFanPower"
        Me.headerTotFanPower.ReadOnly = True
        '
        'btnApplyAll
        '
        Me.btnApplyAll.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnApplyAll.AutoSize = True
        Me.btnApplyAll.Location = New System.Drawing.Point(4, 4)
        Me.btnApplyAll.Margin = New System.Windows.Forms.Padding(4)
        Me.btnApplyAll.Name = "btnApplyAll"
        Me.btnApplyAll.Size = New System.Drawing.Size(195, 41)
        Me.btnApplyAll.TabIndex = 6
        Me.btnApplyAll.Text = "Apply settings to all systems"
        Me.btnApplyAll.UseVisualStyleBackColor = True
        '
        'comboGlobalHP
        '
        Me.comboGlobalHP.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.comboGlobalHP.FormattingEnabled = True
        Me.comboGlobalHP.Location = New System.Drawing.Point(207, 12)
        Me.comboGlobalHP.Margin = New System.Windows.Forms.Padding(4)
        Me.comboGlobalHP.Name = "comboGlobalHP"
        Me.comboGlobalHP.Size = New System.Drawing.Size(199, 24)
        Me.comboGlobalHP.TabIndex = 7
        '
        'comboGlobalFanEff
        '
        Me.comboGlobalFanEff.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.comboGlobalFanEff.FormattingEnabled = True
        Me.comboGlobalFanEff.Location = New System.Drawing.Point(414, 12)
        Me.comboGlobalFanEff.Margin = New System.Windows.Forms.Padding(4)
        Me.comboGlobalFanEff.Name = "comboGlobalFanEff"
        Me.comboGlobalFanEff.Size = New System.Drawing.Size(199, 24)
        Me.comboGlobalFanEff.TabIndex = 8
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnApplyAll, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.datagridSys, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.comboGlobalFanEff, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.comboGlobalHP, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(15, 15)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(925, 315)
        Me.TableLayoutPanel1.TabIndex = 9
        '
        'pnlFans
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "pnlFans"
        Me.Padding = New System.Windows.Forms.Padding(15)
        Me.Size = New System.Drawing.Size(955, 345)
        CType(Me.datagridSys, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents datagridSys As DataGridView
    Friend WithEvents btnApplyAll As Button
    Friend WithEvents comboGlobalHP As ComboBox
    Friend WithEvents comboGlobalFanEff As ComboBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents headerName As DataGridViewTextBoxColumn
    Friend WithEvents headerNoFans As DataGridViewTextBoxColumn
    Friend WithEvents headerAshraeType As DataGridViewComboBoxColumn
    Friend WithEvents headerOption As DataGridViewComboBoxColumn
    Friend WithEvents headerEffMethod As DataGridViewComboBoxColumn
    Friend WithEvents headerPressureDrop As DataGridViewTextBoxColumn
    Friend WithEvents headerDesignFlow As DataGridViewTextBoxColumn
    Friend WithEvents headerHP As DataGridViewTextBoxColumn
    Friend WithEvents headerEfficiency As DataGridViewTextBoxColumn
    Friend WithEvents headerSFP As DataGridViewTextBoxColumn
    Friend WithEvents headerTotFanPower As DataGridViewTextBoxColumn
End Class
