<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlLightEdit
    Inherits System.Windows.Forms.UserControl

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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblCutOff = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbAPD = New System.Windows.Forms.ComboBox()
        Me.cmbDaylightControl = New System.Windows.Forms.ComboBox()
        Me.txtCutOff = New System.Windows.Forms.TextBox()
        Me.txtTargetIlluminance = New System.Windows.Forms.TextBox()
        Me.txtMinPercent = New System.Windows.Forms.TextBox()
        Me.txtParasiticPower = New System.Windows.Forms.TextBox()
        Me.ckbPhotocell = New System.Windows.Forms.CheckBox()
        Me.lblMinPercent = New System.Windows.Forms.Label()
        Me.lblParasiticPower = New System.Windows.Forms.Label()
        Me.lblDaylightFactorMultiplier = New System.Windows.Forms.Label()
        Me.txtUserDF = New System.Windows.Forms.TextBox()
        Me.txtDesignDF = New System.Windows.Forms.TextBox()
        Me.btnUserMethod = New System.Windows.Forms.RadioButton()
        Me.btnBREMethod = New System.Windows.Forms.RadioButton()
        Me.lblDisplayLampEfficacy = New System.Windows.Forms.Label()
        Me.txtDisplayLightingEfficacy = New System.Windows.Forms.TextBox()
        Me.ckbATS = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ckbBackSpaceSensor = New System.Windows.Forms.CheckBox()
        Me.lblMinIlluminance = New System.Windows.Forms.Label()
        Me.txtMinIlluminance = New System.Windows.Forms.TextBox()
        Me.txtLampGeneralPowerDensity = New System.Windows.Forms.TextBox()
        Me.btnLightingGainFunc = New System.Windows.Forms.RadioButton()
        Me.cmdChanges = New System.Windows.Forms.Button()
        Me.grpControl = New System.Windows.Forms.GroupBox()
        Me.tlpControl = New System.Windows.Forms.TableLayoutPanel()
        Me.ckbConstantIlluminanceControl = New System.Windows.Forms.CheckBox()
        Me.grpPower = New System.Windows.Forms.GroupBox()
        Me.tlpPower = New System.Windows.Forms.TableLayoutPanel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblLampType = New System.Windows.Forms.Label()
        Me.btnLightingEfficacyFunc = New System.Windows.Forms.RadioButton()
        Me.cmbLampType = New System.Windows.Forms.ComboBox()
        Me.txtLightingEfficacy = New System.Windows.Forms.TextBox()
        Me.groupDF = New System.Windows.Forms.GroupBox()
        Me.tlpDF = New System.Windows.Forms.TableLayoutPanel()
        Me.grpPar = New System.Windows.Forms.GroupBox()
        Me.tlpPar = New System.Windows.Forms.TableLayoutPanel()
        Me.txtDesignIlluminance = New System.Windows.Forms.TextBox()
        Me.txtMF = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblMF = New System.Windows.Forms.Label()
        Me.lblMinIll = New System.Windows.Forms.Label()
        Me.lblMaxIll = New System.Windows.Forms.Label()
        Me.txtMinIll = New System.Windows.Forms.TextBox()
        Me.txtMaxIll = New System.Windows.Forms.TextBox()
        Me.grpDL = New System.Windows.Forms.GroupBox()
        Me.tlpDL = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.grpControl.SuspendLayout()
        Me.tlpControl.SuspendLayout()
        Me.grpPower.SuspendLayout()
        Me.tlpPower.SuspendLayout()
        Me.groupDF.SuspendLayout()
        Me.tlpDF.SuspendLayout()
        Me.grpPar.SuspendLayout()
        Me.tlpPar.SuspendLayout()
        Me.grpDL.SuspendLayout()
        Me.tlpDL.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(81, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(126, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Auto Presence Detection"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(126, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Daylight Control"
        '
        'lblCutOff
        '
        Me.lblCutOff.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblCutOff.AutoSize = True
        Me.lblCutOff.Location = New System.Drawing.Point(122, 260)
        Me.lblCutOff.Name = "lblCutOff"
        Me.lblCutOff.Size = New System.Drawing.Size(85, 13)
        Me.lblCutOff.TabIndex = 2
        Me.lblCutOff.Text = "Area Cut Off (m²)"
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(30, 107)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(177, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "NCM Activity Room Illuminance (lux)"
        '
        'cmbAPD
        '
        Me.cmbAPD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAPD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAPD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAPD.FormattingEnabled = True
        Me.cmbAPD.Location = New System.Drawing.Point(213, 3)
        Me.cmbAPD.Name = "cmbAPD"
        Me.cmbAPD.Size = New System.Drawing.Size(748, 21)
        Me.cmbAPD.TabIndex = 0
        '
        'cmbDaylightControl
        '
        Me.cmbDaylightControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDaylightControl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDaylightControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDaylightControl.FormattingEnabled = True
        Me.cmbDaylightControl.Location = New System.Drawing.Point(213, 30)
        Me.cmbDaylightControl.Name = "cmbDaylightControl"
        Me.cmbDaylightControl.Size = New System.Drawing.Size(748, 21)
        Me.cmbDaylightControl.TabIndex = 1
        '
        'txtCutOff
        '
        Me.txtCutOff.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCutOff.Location = New System.Drawing.Point(213, 257)
        Me.txtCutOff.Name = "txtCutOff"
        Me.txtCutOff.Size = New System.Drawing.Size(748, 20)
        Me.txtCutOff.TabIndex = 12
        '
        'txtTargetIlluminance
        '
        Me.txtTargetIlluminance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtTargetIlluminance.Location = New System.Drawing.Point(213, 104)
        Me.txtTargetIlluminance.Name = "txtTargetIlluminance"
        Me.txtTargetIlluminance.ReadOnly = True
        Me.txtTargetIlluminance.Size = New System.Drawing.Size(748, 20)
        Me.txtTargetIlluminance.TabIndex = 9
        '
        'txtMinPercent
        '
        Me.txtMinPercent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMinPercent.Location = New System.Drawing.Point(213, 3)
        Me.txtMinPercent.Name = "txtMinPercent"
        Me.txtMinPercent.Size = New System.Drawing.Size(748, 20)
        Me.txtMinPercent.TabIndex = 4
        '
        'txtParasiticPower
        '
        Me.txtParasiticPower.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtParasiticPower.Location = New System.Drawing.Point(213, 208)
        Me.txtParasiticPower.Name = "txtParasiticPower"
        Me.txtParasiticPower.Size = New System.Drawing.Size(748, 20)
        Me.txtParasiticPower.TabIndex = 10
        '
        'ckbPhotocell
        '
        Me.ckbPhotocell.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ckbPhotocell.AutoSize = True
        Me.ckbPhotocell.Location = New System.Drawing.Point(213, 234)
        Me.ckbPhotocell.Name = "ckbPhotocell"
        Me.ckbPhotocell.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.ckbPhotocell.Size = New System.Drawing.Size(193, 17)
        Me.ckbPhotocell.TabIndex = 11
        Me.ckbPhotocell.Text = "PhotoCell Sensor is on Timer Clock"
        Me.ckbPhotocell.UseVisualStyleBackColor = True
        '
        'lblMinPercent
        '
        Me.lblMinPercent.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblMinPercent.AutoSize = True
        Me.lblMinPercent.Location = New System.Drawing.Point(59, 6)
        Me.lblMinPercent.Name = "lblMinPercent"
        Me.lblMinPercent.Size = New System.Drawing.Size(148, 13)
        Me.lblMinPercent.TabIndex = 14
        Me.lblMinPercent.Text = "Minimum Percentage Gain (%)"
        '
        'lblParasiticPower
        '
        Me.lblParasiticPower.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblParasiticPower.AutoSize = True
        Me.lblParasiticPower.Location = New System.Drawing.Point(91, 211)
        Me.lblParasiticPower.Name = "lblParasiticPower"
        Me.lblParasiticPower.Size = New System.Drawing.Size(116, 13)
        Me.lblParasiticPower.TabIndex = 15
        Me.lblParasiticPower.Text = "Parasitic Power (W/m²)"
        '
        'lblDaylightFactorMultiplier
        '
        Me.lblDaylightFactorMultiplier.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDaylightFactorMultiplier.AutoSize = True
        Me.tlpDF.SetColumnSpan(Me.lblDaylightFactorMultiplier, 2)
        Me.lblDaylightFactorMultiplier.Location = New System.Drawing.Point(3, 52)
        Me.lblDaylightFactorMultiplier.Name = "lblDaylightFactorMultiplier"
        Me.lblDaylightFactorMultiplier.Padding = New System.Windows.Forms.Padding(0, 2, 0, 2)
        Me.lblDaylightFactorMultiplier.Size = New System.Drawing.Size(958, 17)
        Me.lblDaylightFactorMultiplier.TabIndex = 9
        Me.lblDaylightFactorMultiplier.Text = "Daylight Factor will be multiplied by 1.75 for this type of function"
        Me.lblDaylightFactorMultiplier.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblDaylightFactorMultiplier.Visible = False
        '
        'txtUserDF
        '
        Me.txtUserDF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtUserDF.Location = New System.Drawing.Point(213, 29)
        Me.txtUserDF.Name = "txtUserDF"
        Me.txtUserDF.ReadOnly = True
        Me.txtUserDF.Size = New System.Drawing.Size(748, 20)
        Me.txtUserDF.TabIndex = 8
        '
        'txtDesignDF
        '
        Me.txtDesignDF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDesignDF.Location = New System.Drawing.Point(213, 3)
        Me.txtDesignDF.Name = "txtDesignDF"
        Me.txtDesignDF.ReadOnly = True
        Me.txtDesignDF.Size = New System.Drawing.Size(748, 20)
        Me.txtDesignDF.TabIndex = 7
        '
        'btnUserMethod
        '
        Me.btnUserMethod.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnUserMethod.AutoSize = True
        Me.btnUserMethod.Location = New System.Drawing.Point(120, 30)
        Me.btnUserMethod.Name = "btnUserMethod"
        Me.btnUserMethod.Size = New System.Drawing.Size(87, 17)
        Me.btnUserMethod.TabIndex = 6
        Me.btnUserMethod.TabStop = True
        Me.btnUserMethod.Text = "Source TBD:"
        Me.btnUserMethod.UseVisualStyleBackColor = True
        '
        'btnBREMethod
        '
        Me.btnBREMethod.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnBREMethod.AutoSize = True
        Me.btnBREMethod.Location = New System.Drawing.Point(118, 4)
        Me.btnBREMethod.Name = "btnBREMethod"
        Me.btnBREMethod.Size = New System.Drawing.Size(89, 17)
        Me.btnBREMethod.TabIndex = 5
        Me.btnBREMethod.TabStop = True
        Me.btnBREMethod.Text = "BRE Method:"
        Me.btnBREMethod.UseVisualStyleBackColor = True
        '
        'lblDisplayLampEfficacy
        '
        Me.lblDisplayLampEfficacy.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblDisplayLampEfficacy.AutoSize = True
        Me.lblDisplayLampEfficacy.Location = New System.Drawing.Point(4, 21)
        Me.lblDisplayLampEfficacy.Name = "lblDisplayLampEfficacy"
        Me.lblDisplayLampEfficacy.Size = New System.Drawing.Size(203, 13)
        Me.lblDisplayLampEfficacy.TabIndex = 9
        Me.lblDisplayLampEfficacy.Text = "Lighting Efficacy (lamp lumen/circuit watt)"
        '
        'txtDisplayLightingEfficacy
        '
        Me.txtDisplayLightingEfficacy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDisplayLightingEfficacy.Location = New System.Drawing.Point(213, 18)
        Me.txtDisplayLightingEfficacy.Name = "txtDisplayLightingEfficacy"
        Me.txtDisplayLightingEfficacy.Size = New System.Drawing.Size(748, 20)
        Me.txtDisplayLightingEfficacy.TabIndex = 14
        '
        'ckbATS
        '
        Me.ckbATS.AutoSize = True
        Me.ckbATS.Location = New System.Drawing.Point(213, 44)
        Me.ckbATS.Name = "ckbATS"
        Me.ckbATS.Padding = New System.Windows.Forms.Padding(2, 2, 0, 5)
        Me.ckbATS.Size = New System.Drawing.Size(150, 24)
        Me.ckbATS.TabIndex = 15
        Me.ckbATS.Text = "Automatic Time Switching"
        Me.ckbATS.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label3.AutoSize = True
        Me.tlpDL.SetColumnSpan(Me.Label3, 2)
        Me.Label3.Location = New System.Drawing.Point(47, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Padding = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.Label3.Size = New System.Drawing.Size(870, 15)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "The NCM Activity determines if a Zone has Display Lighting. If theZone in your re" & _
    "al building does not have Display Lighting then set the Lighting Efficacy to 95 (" & _
    "lamp lumen/circuit watt)."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ckbBackSpaceSensor
        '
        Me.ckbBackSpaceSensor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ckbBackSpaceSensor.AutoSize = True
        Me.ckbBackSpaceSensor.Location = New System.Drawing.Point(213, 29)
        Me.ckbBackSpaceSensor.Name = "ckbBackSpaceSensor"
        Me.ckbBackSpaceSensor.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.ckbBackSpaceSensor.Size = New System.Drawing.Size(123, 17)
        Me.ckbBackSpaceSensor.TabIndex = 20
        Me.ckbBackSpaceSensor.Text = "Back Space Sensor"
        Me.ckbBackSpaceSensor.UseVisualStyleBackColor = True
        '
        'lblMinIlluminance
        '
        Me.lblMinIlluminance.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblMinIlluminance.AutoSize = True
        Me.lblMinIlluminance.Location = New System.Drawing.Point(81, 185)
        Me.lblMinIlluminance.Name = "lblMinIlluminance"
        Me.lblMinIlluminance.Size = New System.Drawing.Size(126, 13)
        Me.lblMinIlluminance.TabIndex = 21
        Me.lblMinIlluminance.Text = "Minimum Illuminance (lux)"
        Me.lblMinIlluminance.Visible = False
        '
        'txtMinIlluminance
        '
        Me.txtMinIlluminance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMinIlluminance.Location = New System.Drawing.Point(213, 182)
        Me.txtMinIlluminance.Name = "txtMinIlluminance"
        Me.txtMinIlluminance.ReadOnly = True
        Me.txtMinIlluminance.Size = New System.Drawing.Size(748, 20)
        Me.txtMinIlluminance.TabIndex = 22
        Me.txtMinIlluminance.Visible = False
        '
        'txtLampGeneralPowerDensity
        '
        Me.txtLampGeneralPowerDensity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLampGeneralPowerDensity.Location = New System.Drawing.Point(213, 112)
        Me.txtLampGeneralPowerDensity.Name = "txtLampGeneralPowerDensity"
        Me.txtLampGeneralPowerDensity.Size = New System.Drawing.Size(748, 20)
        Me.txtLampGeneralPowerDensity.TabIndex = 23
        '
        'btnLightingGainFunc
        '
        Me.btnLightingGainFunc.AutoSize = True
        Me.tlpPower.SetColumnSpan(Me.btnLightingGainFunc, 3)
        Me.btnLightingGainFunc.Location = New System.Drawing.Point(8, 89)
        Me.btnLightingGainFunc.Margin = New System.Windows.Forms.Padding(8, 8, 3, 3)
        Me.btnLightingGainFunc.Name = "btnLightingGainFunc"
        Me.btnLightingGainFunc.Size = New System.Drawing.Size(262, 17)
        Me.btnLightingGainFunc.TabIndex = 1
        Me.btnLightingGainFunc.TabStop = True
        Me.btnLightingGainFunc.Text = "Gain (Required to achieve the Design Illuminance)"
        Me.btnLightingGainFunc.UseVisualStyleBackColor = True
        '
        'cmdChanges
        '
        Me.cmdChanges.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdChanges.Location = New System.Drawing.Point(3, 3)
        Me.cmdChanges.Name = "cmdChanges"
        Me.cmdChanges.Size = New System.Drawing.Size(482, 37)
        Me.cmdChanges.TabIndex = 25
        Me.cmdChanges.Text = "Apply"
        Me.cmdChanges.UseVisualStyleBackColor = True
        '
        'grpControl
        '
        Me.grpControl.AutoSize = True
        Me.grpControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grpControl.BackColor = System.Drawing.SystemColors.Control
        Me.grpControl.Controls.Add(Me.tlpControl)
        Me.grpControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpControl.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.grpControl.Location = New System.Drawing.Point(3, 3)
        Me.grpControl.Name = "grpControl"
        Me.grpControl.Size = New System.Drawing.Size(970, 101)
        Me.grpControl.TabIndex = 0
        Me.grpControl.TabStop = False
        Me.grpControl.Text = "Control Logic"
        '
        'tlpControl
        '
        Me.tlpControl.AutoSize = True
        Me.tlpControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpControl.ColumnCount = 2
        Me.tlpControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 210.0!))
        Me.tlpControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpControl.Controls.Add(Me.cmbDaylightControl, 1, 3)
        Me.tlpControl.Controls.Add(Me.Label2, 0, 3)
        Me.tlpControl.Controls.Add(Me.Label1, 0, 1)
        Me.tlpControl.Controls.Add(Me.cmbAPD, 1, 1)
        Me.tlpControl.Controls.Add(Me.ckbConstantIlluminanceControl, 1, 4)
        Me.tlpControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpControl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tlpControl.Location = New System.Drawing.Point(3, 19)
        Me.tlpControl.Name = "tlpControl"
        Me.tlpControl.RowCount = 5
        Me.tlpControl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpControl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpControl.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpControl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.tlpControl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpControl.Size = New System.Drawing.Size(964, 79)
        Me.tlpControl.TabIndex = 0
        '
        'ckbConstantIlluminanceControl
        '
        Me.ckbConstantIlluminanceControl.AutoSize = True
        Me.ckbConstantIlluminanceControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbConstantIlluminanceControl.Location = New System.Drawing.Point(213, 57)
        Me.ckbConstantIlluminanceControl.Name = "ckbConstantIlluminanceControl"
        Me.ckbConstantIlluminanceControl.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.ckbConstantIlluminanceControl.Size = New System.Drawing.Size(162, 17)
        Me.ckbConstantIlluminanceControl.TabIndex = 2
        Me.ckbConstantIlluminanceControl.Text = "Constant Illuminance Control"
        Me.ckbConstantIlluminanceControl.UseVisualStyleBackColor = True
        '
        'grpPower
        '
        Me.grpPower.AutoSize = True
        Me.grpPower.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grpPower.Controls.Add(Me.tlpPower)
        Me.grpPower.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpPower.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpPower.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.grpPower.Location = New System.Drawing.Point(3, 110)
        Me.grpPower.Name = "grpPower"
        Me.grpPower.Size = New System.Drawing.Size(970, 157)
        Me.grpPower.TabIndex = 1
        Me.grpPower.TabStop = False
        Me.grpPower.Text = "Power Definition Method"
        '
        'tlpPower
        '
        Me.tlpPower.AutoSize = True
        Me.tlpPower.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpPower.ColumnCount = 3
        Me.tlpPower.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpPower.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 190.0!))
        Me.tlpPower.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpPower.Controls.Add(Me.btnLightingGainFunc, 0, 3)
        Me.tlpPower.Controls.Add(Me.Label6, 0, 4)
        Me.tlpPower.Controls.Add(Me.Label5, 0, 2)
        Me.tlpPower.Controls.Add(Me.lblLampType, 1, 1)
        Me.tlpPower.Controls.Add(Me.btnLightingEfficacyFunc, 0, 0)
        Me.tlpPower.Controls.Add(Me.cmbLampType, 2, 1)
        Me.tlpPower.Controls.Add(Me.txtLightingEfficacy, 2, 2)
        Me.tlpPower.Controls.Add(Me.txtLampGeneralPowerDensity, 2, 4)
        Me.tlpPower.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpPower.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlpPower.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tlpPower.Location = New System.Drawing.Point(3, 19)
        Me.tlpPower.Name = "tlpPower"
        Me.tlpPower.RowCount = 5
        Me.tlpPower.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPower.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPower.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPower.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPower.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPower.Size = New System.Drawing.Size(964, 135)
        Me.tlpPower.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.tlpPower.SetColumnSpan(Me.Label6, 2)
        Me.Label6.Location = New System.Drawing.Point(56, 114)
        Me.Label6.Name = "Label6"
        Me.Label6.Padding = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.Label6.Size = New System.Drawing.Size(151, 15)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "General Power Density (W/m²)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.tlpPower.SetColumnSpan(Me.Label5, 2)
        Me.Label5.Location = New System.Drawing.Point(63, 61)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Luminaire lumens/circuit watt"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLampType
        '
        Me.lblLampType.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblLampType.AutoSize = True
        Me.lblLampType.Location = New System.Drawing.Point(147, 35)
        Me.lblLampType.Name = "lblLampType"
        Me.lblLampType.Size = New System.Drawing.Size(60, 13)
        Me.lblLampType.TabIndex = 9
        Me.lblLampType.Text = "Lamp Type"
        Me.lblLampType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnLightingEfficacyFunc
        '
        Me.btnLightingEfficacyFunc.AutoSize = True
        Me.tlpPower.SetColumnSpan(Me.btnLightingEfficacyFunc, 2)
        Me.btnLightingEfficacyFunc.Location = New System.Drawing.Point(8, 8)
        Me.btnLightingEfficacyFunc.Margin = New System.Windows.Forms.Padding(8, 8, 3, 3)
        Me.btnLightingEfficacyFunc.Name = "btnLightingEfficacyFunc"
        Me.btnLightingEfficacyFunc.Size = New System.Drawing.Size(63, 17)
        Me.btnLightingEfficacyFunc.TabIndex = 0
        Me.btnLightingEfficacyFunc.TabStop = True
        Me.btnLightingEfficacyFunc.Text = "Efficacy" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.btnLightingEfficacyFunc.UseVisualStyleBackColor = True
        '
        'cmbLampType
        '
        Me.cmbLampType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbLampType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLampType.FormattingEnabled = True
        Me.cmbLampType.Location = New System.Drawing.Point(213, 31)
        Me.cmbLampType.Name = "cmbLampType"
        Me.cmbLampType.Size = New System.Drawing.Size(748, 21)
        Me.cmbLampType.TabIndex = 2
        '
        'txtLightingEfficacy
        '
        Me.txtLightingEfficacy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLightingEfficacy.Location = New System.Drawing.Point(213, 58)
        Me.txtLightingEfficacy.Name = "txtLightingEfficacy"
        Me.txtLightingEfficacy.Size = New System.Drawing.Size(748, 20)
        Me.txtLightingEfficacy.TabIndex = 3
        '
        'groupDF
        '
        Me.groupDF.AutoSize = True
        Me.groupDF.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.groupDF.Controls.Add(Me.tlpDF)
        Me.groupDF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupDF.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.groupDF.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.groupDF.Location = New System.Drawing.Point(3, 273)
        Me.groupDF.Name = "groupDF"
        Me.groupDF.Size = New System.Drawing.Size(970, 91)
        Me.groupDF.TabIndex = 2
        Me.groupDF.TabStop = False
        Me.groupDF.Text = "Daylight Factor (%)"
        '
        'tlpDF
        '
        Me.tlpDF.AutoSize = True
        Me.tlpDF.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpDF.ColumnCount = 2
        Me.tlpDF.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 210.0!))
        Me.tlpDF.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpDF.Controls.Add(Me.lblDaylightFactorMultiplier, 0, 2)
        Me.tlpDF.Controls.Add(Me.txtDesignDF, 1, 0)
        Me.tlpDF.Controls.Add(Me.btnUserMethod, 0, 1)
        Me.tlpDF.Controls.Add(Me.txtUserDF, 1, 1)
        Me.tlpDF.Controls.Add(Me.btnBREMethod, 0, 0)
        Me.tlpDF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpDF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlpDF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tlpDF.Location = New System.Drawing.Point(3, 19)
        Me.tlpDF.Name = "tlpDF"
        Me.tlpDF.RowCount = 3
        Me.tlpDF.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDF.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDF.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDF.Size = New System.Drawing.Size(964, 69)
        Me.tlpDF.TabIndex = 0
        '
        'grpPar
        '
        Me.grpPar.AutoSize = True
        Me.grpPar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grpPar.Controls.Add(Me.tlpPar)
        Me.grpPar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpPar.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpPar.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.grpPar.Location = New System.Drawing.Point(3, 370)
        Me.grpPar.Name = "grpPar"
        Me.grpPar.Size = New System.Drawing.Size(970, 302)
        Me.grpPar.TabIndex = 3
        Me.grpPar.TabStop = False
        Me.grpPar.Text = "Parameters"
        '
        'tlpPar
        '
        Me.tlpPar.AutoSize = True
        Me.tlpPar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpPar.ColumnCount = 2
        Me.tlpPar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 210.0!))
        Me.tlpPar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpPar.Controls.Add(Me.ckbBackSpaceSensor, 1, 1)
        Me.tlpPar.Controls.Add(Me.txtMinPercent, 1, 0)
        Me.tlpPar.Controls.Add(Me.lblMinPercent, 0, 0)
        Me.tlpPar.Controls.Add(Me.lblCutOff, 0, 10)
        Me.tlpPar.Controls.Add(Me.txtParasiticPower, 1, 8)
        Me.tlpPar.Controls.Add(Me.ckbPhotocell, 1, 9)
        Me.tlpPar.Controls.Add(Me.txtCutOff, 1, 10)
        Me.tlpPar.Controls.Add(Me.txtMinIlluminance, 1, 7)
        Me.tlpPar.Controls.Add(Me.lblParasiticPower, 0, 8)
        Me.tlpPar.Controls.Add(Me.txtTargetIlluminance, 1, 4)
        Me.tlpPar.Controls.Add(Me.lblMinIlluminance, 0, 7)
        Me.tlpPar.Controls.Add(Me.txtDesignIlluminance, 1, 3)
        Me.tlpPar.Controls.Add(Me.Label4, 0, 4)
        Me.tlpPar.Controls.Add(Me.txtMF, 1, 2)
        Me.tlpPar.Controls.Add(Me.Label7, 0, 3)
        Me.tlpPar.Controls.Add(Me.lblMF, 0, 2)
        Me.tlpPar.Controls.Add(Me.lblMinIll, 0, 5)
        Me.tlpPar.Controls.Add(Me.lblMaxIll, 0, 6)
        Me.tlpPar.Controls.Add(Me.txtMinIll, 1, 5)
        Me.tlpPar.Controls.Add(Me.txtMaxIll, 1, 6)
        Me.tlpPar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpPar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlpPar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tlpPar.Location = New System.Drawing.Point(3, 19)
        Me.tlpPar.Name = "tlpPar"
        Me.tlpPar.RowCount = 11
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.Size = New System.Drawing.Size(964, 280)
        Me.tlpPar.TabIndex = 0
        '
        'txtDesignIlluminance
        '
        Me.txtDesignIlluminance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDesignIlluminance.Location = New System.Drawing.Point(213, 78)
        Me.txtDesignIlluminance.Name = "txtDesignIlluminance"
        Me.txtDesignIlluminance.Size = New System.Drawing.Size(748, 20)
        Me.txtDesignIlluminance.TabIndex = 23
        '
        'txtMF
        '
        Me.txtMF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMF.Location = New System.Drawing.Point(213, 52)
        Me.txtMF.Name = "txtMF"
        Me.txtMF.Size = New System.Drawing.Size(748, 20)
        Me.txtMF.TabIndex = 25
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(58, 81)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(149, 13)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "Design Room Illuminance (lux)"
        '
        'lblMF
        '
        Me.lblMF.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblMF.AutoSize = True
        Me.lblMF.Location = New System.Drawing.Point(105, 55)
        Me.lblMF.Name = "lblMF"
        Me.lblMF.Size = New System.Drawing.Size(102, 13)
        Me.lblMF.TabIndex = 26
        Me.lblMF.Text = "Maintenance Factor"
        '
        'lblMinIll
        '
        Me.lblMinIll.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblMinIll.AutoSize = True
        Me.lblMinIll.Location = New System.Drawing.Point(41, 133)
        Me.lblMinIll.Name = "lblMinIll"
        Me.lblMinIll.Size = New System.Drawing.Size(166, 13)
        Me.lblMinIll.TabIndex = 27
        Me.lblMinIll.Text = "NCM Activity Min Illuminance (lux)"
        '
        'lblMaxIll
        '
        Me.lblMaxIll.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblMaxIll.AutoSize = True
        Me.lblMaxIll.Location = New System.Drawing.Point(38, 159)
        Me.lblMaxIll.Name = "lblMaxIll"
        Me.lblMaxIll.Size = New System.Drawing.Size(169, 13)
        Me.lblMaxIll.TabIndex = 28
        Me.lblMaxIll.Text = "NCM Activity Max Illuminance (lux)"
        '
        'txtMinIll
        '
        Me.txtMinIll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMinIll.Location = New System.Drawing.Point(213, 130)
        Me.txtMinIll.Name = "txtMinIll"
        Me.txtMinIll.ReadOnly = True
        Me.txtMinIll.Size = New System.Drawing.Size(748, 20)
        Me.txtMinIll.TabIndex = 29
        '
        'txtMaxIll
        '
        Me.txtMaxIll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtMaxIll.Location = New System.Drawing.Point(213, 156)
        Me.txtMaxIll.Name = "txtMaxIll"
        Me.txtMaxIll.ReadOnly = True
        Me.txtMaxIll.Size = New System.Drawing.Size(748, 20)
        Me.txtMaxIll.TabIndex = 30
        '
        'grpDL
        '
        Me.grpDL.AutoSize = True
        Me.grpDL.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grpDL.Controls.Add(Me.tlpDL)
        Me.grpDL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpDL.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDL.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.grpDL.Location = New System.Drawing.Point(3, 678)
        Me.grpDL.Name = "grpDL"
        Me.grpDL.Size = New System.Drawing.Size(970, 93)
        Me.grpDL.TabIndex = 4
        Me.grpDL.TabStop = False
        Me.grpDL.Text = "Display Lighting"
        '
        'tlpDL
        '
        Me.tlpDL.AutoSize = True
        Me.tlpDL.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpDL.ColumnCount = 2
        Me.tlpDL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 210.0!))
        Me.tlpDL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpDL.Controls.Add(Me.lblDisplayLampEfficacy, 0, 1)
        Me.tlpDL.Controls.Add(Me.Label3, 0, 0)
        Me.tlpDL.Controls.Add(Me.ckbATS, 1, 2)
        Me.tlpDL.Controls.Add(Me.txtDisplayLightingEfficacy, 1, 1)
        Me.tlpDL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpDL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlpDL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tlpDL.Location = New System.Drawing.Point(3, 19)
        Me.tlpDL.Name = "tlpDL"
        Me.tlpDL.RowCount = 3
        Me.tlpDL.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDL.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDL.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDL.Size = New System.Drawing.Size(964, 71)
        Me.tlpDL.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdChanges, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnRefresh, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(976, 44)
        Me.TableLayoutPanel2.TabIndex = 5
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(491, 3)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(482, 37)
        Me.btnRefresh.TabIndex = 26
        Me.btnRefresh.Text = "Discard Changes"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.AutoSize = True
        Me.TableLayoutPanel3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(982, 830)
        Me.TableLayoutPanel3.TabIndex = 27
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.AutoScroll = True
        Me.TableLayoutPanel4.AutoSize = True
        Me.TableLayoutPanel4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.grpControl, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.grpPower, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.groupDF, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.grpPar, 0, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.grpDL, 0, 4)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 53)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 5
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(976, 774)
        Me.TableLayoutPanel4.TabIndex = 28
        '
        'pnlLightEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Name = "pnlLightEdit"
        Me.Size = New System.Drawing.Size(982, 830)
        Me.grpControl.ResumeLayout(False)
        Me.grpControl.PerformLayout()
        Me.tlpControl.ResumeLayout(False)
        Me.tlpControl.PerformLayout()
        Me.grpPower.ResumeLayout(False)
        Me.grpPower.PerformLayout()
        Me.tlpPower.ResumeLayout(False)
        Me.tlpPower.PerformLayout()
        Me.groupDF.ResumeLayout(False)
        Me.groupDF.PerformLayout()
        Me.tlpDF.ResumeLayout(False)
        Me.tlpDF.PerformLayout()
        Me.grpPar.ResumeLayout(False)
        Me.grpPar.PerformLayout()
        Me.tlpPar.ResumeLayout(False)
        Me.tlpPar.PerformLayout()
        Me.grpDL.ResumeLayout(False)
        Me.grpDL.PerformLayout()
        Me.tlpDL.ResumeLayout(False)
        Me.tlpDL.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblCutOff As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents cmbAPD As ComboBox
    Friend WithEvents cmbDaylightControl As ComboBox
    Friend WithEvents txtCutOff As TextBox
    Friend WithEvents txtTargetIlluminance As TextBox
    Friend WithEvents txtMinPercent As TextBox
    Friend WithEvents txtParasiticPower As TextBox
    Friend WithEvents ckbPhotocell As CheckBox
    Friend WithEvents lblMinPercent As Label
    Friend WithEvents lblParasiticPower As Label
    Friend WithEvents txtUserDF As TextBox
    Friend WithEvents txtDesignDF As TextBox
    Friend WithEvents btnUserMethod As RadioButton
    Friend WithEvents btnBREMethod As RadioButton
    Friend WithEvents lblDisplayLampEfficacy As Label
    Friend WithEvents txtDisplayLightingEfficacy As TextBox
    Friend WithEvents ckbATS As CheckBox
    Friend WithEvents ckbBackSpaceSensor As CheckBox
    Friend WithEvents lblMinIlluminance As Label
    Friend WithEvents txtMinIlluminance As TextBox
    Friend WithEvents lblDaylightFactorMultiplier As Label
    Friend WithEvents txtLampGeneralPowerDensity As TextBox
    Friend WithEvents btnLightingGainFunc As RadioButton
    Friend WithEvents Label3 As Label
    Friend WithEvents cmdChanges As Button
    Friend WithEvents grpControl As GroupBox
    Friend WithEvents tlpControl As TableLayoutPanel
    Friend WithEvents grpPower As GroupBox
    Friend WithEvents tlpPower As TableLayoutPanel
    Friend WithEvents Label6 As Label
    Friend WithEvents tlpDF As TableLayoutPanel
    Friend WithEvents groupDF As GroupBox
    Friend WithEvents tlpPar As TableLayoutPanel
    Friend WithEvents grpPar As GroupBox
    Friend WithEvents tlpDL As TableLayoutPanel
    Friend WithEvents grpDL As GroupBox
    Friend WithEvents btnLightingEfficacyFunc As RadioButton
    Friend WithEvents lblLampType As Label
    Friend WithEvents cmbLampType As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtLightingEfficacy As TextBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents btnRefresh As Button
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents ckbConstantIlluminanceControl As CheckBox
    Friend WithEvents txtDesignIlluminance As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtMF As TextBox
    Friend WithEvents lblMF As Label
    Friend WithEvents lblMinIll As Label
    Friend WithEvents lblMaxIll As Label
    Friend WithEvents txtMinIll As TextBox
    Friend WithEvents txtMaxIll As TextBox
End Class
