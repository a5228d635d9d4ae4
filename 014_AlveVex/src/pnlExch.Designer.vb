<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlExch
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
        Me.dataGridExch = New System.Windows.Forms.DataGridView()
        Me.labelClimateZone = New System.Windows.Forms.Label()
        Me.comboClimate = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.columnSystemName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.columnMethod = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.columnRegsVersion = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.columnDAF = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.columnFAR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.columnCooling = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.columnHeating60F = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.columnProposedHR = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.columnToxicExhaust = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.columnGreasyKitchen = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.columnLab = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.columnDehumInSeries = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.columnSiteHeating60 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.columnWeeklyHrs20 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.column8000 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.columnEnableHR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dataGridExch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dataGridExch
        '
        Me.dataGridExch.AllowUserToAddRows = False
        Me.dataGridExch.AllowUserToDeleteRows = False
        Me.dataGridExch.AllowUserToResizeRows = False
        Me.dataGridExch.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dataGridExch.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dataGridExch.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataGridExch.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.columnSystemName, Me.columnMethod, Me.columnRegsVersion, Me.columnDAF, Me.columnFAR, Me.columnCooling, Me.columnHeating60F, Me.columnProposedHR, Me.columnToxicExhaust, Me.columnGreasyKitchen, Me.columnLab, Me.columnDehumInSeries, Me.columnSiteHeating60, Me.columnWeeklyHrs20, Me.column8000, Me.columnEnableHR})
        Me.TableLayoutPanel1.SetColumnSpan(Me.dataGridExch, 3)
        Me.dataGridExch.Location = New System.Drawing.Point(3, 30)
        Me.dataGridExch.Name = "dataGridExch"
        Me.dataGridExch.RowHeadersVisible = False
        Me.dataGridExch.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dataGridExch.Size = New System.Drawing.Size(908, 387)
        Me.dataGridExch.TabIndex = 0
        '
        'labelClimateZone
        '
        Me.labelClimateZone.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.labelClimateZone.AutoSize = True
        Me.labelClimateZone.Location = New System.Drawing.Point(3, 7)
        Me.labelClimateZone.Name = "labelClimateZone"
        Me.labelClimateZone.Size = New System.Drawing.Size(69, 13)
        Me.labelClimateZone.TabIndex = 2
        Me.labelClimateZone.Text = "Climate Zone"
        '
        'comboClimate
        '
        Me.comboClimate.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.comboClimate.FormattingEnabled = True
        Me.comboClimate.Location = New System.Drawing.Point(78, 3)
        Me.comboClimate.Name = "comboClimate"
        Me.comboClimate.Size = New System.Drawing.Size(168, 21)
        Me.comboClimate.TabIndex = 3
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.dataGridExch, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.labelClimateZone, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.comboClimate, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(15, 15)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(914, 420)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'columnSystemName
        '
        Me.columnSystemName.DataPropertyName = "SystemName"
        Me.columnSystemName.HeaderText = "SystemName"
        Me.columnSystemName.Name = "columnSystemName"
        Me.columnSystemName.ReadOnly = True
        '
        'columnMethod
        '
        Me.columnMethod.DataPropertyName = "MethodDisplay"
        Me.columnMethod.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.columnMethod.HeaderText = "Calculation Method"
        Me.columnMethod.Name = "columnMethod"
        Me.columnMethod.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'columnRegsVersion
        '
        Me.columnRegsVersion.DataPropertyName = "RegsDisplay"
        Me.columnRegsVersion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.columnRegsVersion.HeaderText = "Regs Version"
        Me.columnRegsVersion.Name = "columnRegsVersion"
        Me.columnRegsVersion.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'columnDAF
        '
        Me.columnDAF.DataPropertyName = "DAFDisplay"
        Me.columnDAF.HeaderText = "Design Flow Rate"
        Me.columnDAF.Name = "columnDAF"
        Me.columnDAF.ReadOnly = True
        '
        'columnFAR
        '
        Me.columnFAR.DataPropertyName = "FARDisplay"
        Me.columnFAR.HeaderText = "Fresh Air Rate"
        Me.columnFAR.Name = "columnFAR"
        Me.columnFAR.ReadOnly = True
        '
        'columnCooling
        '
        Me.columnCooling.DataPropertyName = "HasCooling"
        Me.columnCooling.HeaderText = "Has Cooling"
        Me.columnCooling.Name = "columnCooling"
        '
        'columnHeating60F
        '
        Me.columnHeating60F.DataPropertyName = "HeatingTo60F"
        Me.columnHeating60F.HeaderText = "Heating60F"
        Me.columnHeating60F.Name = "columnHeating60F"
        '
        'columnProposedHR
        '
        Me.columnProposedHR.DataPropertyName = "ProposedHasHR"
        Me.columnProposedHR.HeaderText = "HR in these zones in Proposed"
        Me.columnProposedHR.Name = "columnProposedHR"
        '
        'columnToxicExhaust
        '
        Me.columnToxicExhaust.DataPropertyName = "ToxicExhaust"
        Me.columnToxicExhaust.HeaderText = "ToxicExhaust"
        Me.columnToxicExhaust.Name = "columnToxicExhaust"
        '
        'columnGreasyKitchen
        '
        Me.columnGreasyKitchen.DataPropertyName = "GreasyKitchen"
        Me.columnGreasyKitchen.HeaderText = "GreasyKitchen"
        Me.columnGreasyKitchen.Name = "columnGreasyKitchen"
        '
        'columnLab
        '
        Me.columnLab.DataPropertyName = "IsLab"
        Me.columnLab.HeaderText = "Laboratory"
        Me.columnLab.Name = "columnLab"
        '
        'columnDehumInSeries
        '
        Me.columnDehumInSeries.DataPropertyName = "DehumInSeries"
        Me.columnDehumInSeries.HeaderText = "Dehum in Series"
        Me.columnDehumInSeries.Name = "columnDehumInSeries"
        '
        'columnSiteHeating60
        '
        Me.columnSiteHeating60.DataPropertyName = "SiteHeating60PC"
        Me.columnSiteHeating60.HeaderText = "Site Heating 60pc"
        Me.columnSiteHeating60.Name = "columnSiteHeating60"
        '
        'columnWeeklyHrs20
        '
        Me.columnWeeklyHrs20.DataPropertyName = "WeeklyHrsUnder20"
        Me.columnWeeklyHrs20.HeaderText = "Less Than 20 Hours Weekly"
        Me.columnWeeklyHrs20.Name = "columnWeeklyHrs20"
        '
        'column8000
        '
        Me.column8000.DataPropertyName = "Over8000Hrs"
        Me.column8000.HeaderText = "Over 8000 Hours"
        Me.column8000.Name = "column8000"
        '
        'columnEnableHR
        '
        Me.columnEnableHR.DataPropertyName = "EnableBaselineExchangerDisplay"
        Me.columnEnableHR.HeaderText = "Enable Baseline HR"
        Me.columnEnableHR.Name = "columnEnableHR"
        Me.columnEnableHR.ReadOnly = True
        '
        'pnlExch
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "pnlExch"
        Me.Padding = New System.Windows.Forms.Padding(15)
        Me.Size = New System.Drawing.Size(944, 450)
        CType(Me.dataGridExch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dataGridExch As DataGridView
    Friend WithEvents labelClimateZone As Label
    Friend WithEvents comboClimate As ComboBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents columnSystemName As DataGridViewTextBoxColumn
    Friend WithEvents columnMethod As DataGridViewComboBoxColumn
    Friend WithEvents columnRegsVersion As DataGridViewComboBoxColumn
    Friend WithEvents columnDAF As DataGridViewTextBoxColumn
    Friend WithEvents columnFAR As DataGridViewTextBoxColumn
    Friend WithEvents columnCooling As DataGridViewCheckBoxColumn
    Friend WithEvents columnHeating60F As DataGridViewCheckBoxColumn
    Friend WithEvents columnProposedHR As DataGridViewCheckBoxColumn
    Friend WithEvents columnToxicExhaust As DataGridViewCheckBoxColumn
    Friend WithEvents columnGreasyKitchen As DataGridViewCheckBoxColumn
    Friend WithEvents columnLab As DataGridViewCheckBoxColumn
    Friend WithEvents columnDehumInSeries As DataGridViewCheckBoxColumn
    Friend WithEvents columnSiteHeating60 As DataGridViewCheckBoxColumn
    Friend WithEvents columnWeeklyHrs20 As DataGridViewCheckBoxColumn
    Friend WithEvents column8000 As DataGridViewCheckBoxColumn
    Friend WithEvents columnEnableHR As DataGridViewTextBoxColumn
End Class
