<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlLightEdit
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
        Me.txtLampEfficiencyPer100Lux = New System.Windows.Forms.TextBox()
        Me.btnLightingEfficiencyPer100LuxFunc = New System.Windows.Forms.RadioButton()
        Me.cmdChanges = New System.Windows.Forms.Button()
        Me.grpControl = New System.Windows.Forms.GroupBox()
        Me.tlpControl = New System.Windows.Forms.TableLayoutPanel()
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
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(126, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Auto Presence Detection"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 50)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Daylight Control"
        '
        'lblCutOff
        '
        Me.lblCutOff.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblCutOff.AutoSize = True
        Me.lblCutOff.Location = New System.Drawing.Point(99, 157)
        Me.lblCutOff.Name = "lblCutOff"
        Me.lblCutOff.Size = New System.Drawing.Size(85, 13)
        Me.lblCutOff.TabIndex = 2
        Me.lblCutOff.Text = "Area Cut Off (m²)"
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(37, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(147, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Target Room Illuminance (lux)"
        '
        'cmbAPD
        '
        Me.cmbAPD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAPD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAPD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAPD.FormattingEnabled = True
        Me.cmbAPD.Location = New System.Drawing.Point(3, 21)
        Me.cmbAPD.Name = "cmbAPD"
        Me.cmbAPD.Size = New System.Drawing.Size(368, 21)
        Me.cmbAPD.TabIndex = 0
        '
        'cmbDaylightControl
        '
        Me.cmbDaylightControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDaylightControl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDaylightControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDaylightControl.FormattingEnabled = True
        Me.cmbDaylightControl.Location = New System.Drawing.Point(3, 66)
        Me.cmbDaylightControl.Name = "cmbDaylightControl"
        Me.cmbDaylightControl.Size = New System.Drawing.Size(368, 21)
        Me.cmbDaylightControl.TabIndex = 1
        '
        'txtCutOff
        '
        Me.txtCutOff.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtCutOff.Location = New System.Drawing.Point(190, 154)
        Me.txtCutOff.Name = "txtCutOff"
        Me.txtCutOff.Size = New System.Drawing.Size(100, 20)
        Me.txtCutOff.TabIndex = 12
        '
        'txtTargetIlluminance
        '
        Me.txtTargetIlluminance.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtTargetIlluminance.Location = New System.Drawing.Point(190, 52)
        Me.txtTargetIlluminance.Name = "txtTargetIlluminance"
        Me.txtTargetIlluminance.ReadOnly = True
        Me.txtTargetIlluminance.Size = New System.Drawing.Size(100, 20)
        Me.txtTargetIlluminance.TabIndex = 9
        '
        'txtMinPercent
        '
        Me.txtMinPercent.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtMinPercent.Location = New System.Drawing.Point(190, 3)
        Me.txtMinPercent.Name = "txtMinPercent"
        Me.txtMinPercent.Size = New System.Drawing.Size(100, 20)
        Me.txtMinPercent.TabIndex = 4
        '
        'txtParasiticPower
        '
        Me.txtParasiticPower.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtParasiticPower.Location = New System.Drawing.Point(190, 104)
        Me.txtParasiticPower.Name = "txtParasiticPower"
        Me.txtParasiticPower.Size = New System.Drawing.Size(100, 20)
        Me.txtParasiticPower.TabIndex = 10
        '
        'ckbPhotocell
        '
        Me.ckbPhotocell.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ckbPhotocell.AutoSize = True
        Me.tlpPar.SetColumnSpan(Me.ckbPhotocell, 2)
        Me.ckbPhotocell.Location = New System.Drawing.Point(91, 130)
        Me.ckbPhotocell.Name = "ckbPhotocell"
        Me.ckbPhotocell.Size = New System.Drawing.Size(191, 17)
        Me.ckbPhotocell.TabIndex = 11
        Me.ckbPhotocell.Text = "PhotoCell Sensor is on Timer Clock"
        Me.ckbPhotocell.UseVisualStyleBackColor = True
        '
        'lblMinPercent
        '
        Me.lblMinPercent.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblMinPercent.AutoSize = True
        Me.lblMinPercent.Location = New System.Drawing.Point(36, 6)
        Me.lblMinPercent.Name = "lblMinPercent"
        Me.lblMinPercent.Size = New System.Drawing.Size(148, 13)
        Me.lblMinPercent.TabIndex = 14
        Me.lblMinPercent.Text = "Minimum Percentage Gain (%)"
        '
        'lblParasiticPower
        '
        Me.lblParasiticPower.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblParasiticPower.AutoSize = True
        Me.lblParasiticPower.Location = New System.Drawing.Point(68, 107)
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
        Me.lblDaylightFactorMultiplier.Location = New System.Drawing.Point(3, 58)
        Me.lblDaylightFactorMultiplier.Name = "lblDaylightFactorMultiplier"
        Me.lblDaylightFactorMultiplier.Size = New System.Drawing.Size(368, 13)
        Me.lblDaylightFactorMultiplier.TabIndex = 9
        Me.lblDaylightFactorMultiplier.Text = "Daylight Factor will be multiplied by 1.75 for this type of function"
        Me.lblDaylightFactorMultiplier.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblDaylightFactorMultiplier.Visible = False
        '
        'txtUserDF
        '
        Me.txtUserDF.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtUserDF.Location = New System.Drawing.Point(116, 29)
        Me.txtUserDF.Name = "txtUserDF"
        Me.txtUserDF.ReadOnly = True
        Me.txtUserDF.Size = New System.Drawing.Size(100, 20)
        Me.txtUserDF.TabIndex = 8
        '
        'txtDesignDF
        '
        Me.txtDesignDF.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtDesignDF.Location = New System.Drawing.Point(116, 3)
        Me.txtDesignDF.Name = "txtDesignDF"
        Me.txtDesignDF.ReadOnly = True
        Me.txtDesignDF.Size = New System.Drawing.Size(100, 20)
        Me.txtDesignDF.TabIndex = 7
        '
        'btnUserMethod
        '
        Me.btnUserMethod.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnUserMethod.AutoSize = True
        Me.btnUserMethod.Location = New System.Drawing.Point(23, 30)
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
        Me.btnBREMethod.Location = New System.Drawing.Point(21, 4)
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
        Me.lblDisplayLampEfficacy.Location = New System.Drawing.Point(62, 45)
        Me.lblDisplayLampEfficacy.Name = "lblDisplayLampEfficacy"
        Me.lblDisplayLampEfficacy.Size = New System.Drawing.Size(122, 26)
        Me.lblDisplayLampEfficacy.TabIndex = 9
        Me.lblDisplayLampEfficacy.Text = "Lighting Efficacy " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(lamp lumen/circuit watt)"
        Me.lblDisplayLampEfficacy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDisplayLightingEfficacy
        '
        Me.txtDisplayLightingEfficacy.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDisplayLightingEfficacy.Location = New System.Drawing.Point(190, 48)
        Me.txtDisplayLightingEfficacy.Name = "txtDisplayLightingEfficacy"
        Me.txtDisplayLightingEfficacy.Size = New System.Drawing.Size(181, 20)
        Me.txtDisplayLightingEfficacy.TabIndex = 14
        '
        'ckbATS
        '
        Me.ckbATS.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ckbATS.AutoSize = True
        Me.ckbATS.Location = New System.Drawing.Point(190, 81)
        Me.ckbATS.Name = "ckbATS"
        Me.ckbATS.Size = New System.Drawing.Size(181, 17)
        Me.ckbATS.TabIndex = 15
        Me.ckbATS.Text = "Automatic Time Switching"
        Me.ckbATS.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.tlpDL.SetColumnSpan(Me.Label3, 2)
        Me.Label3.Location = New System.Drawing.Point(3, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(368, 39)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "The NCM Activity determines if a Zone has Display Lighting. If the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Zone in your real " &
    "building does not have Display Lighting then set" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the Lighting Efficacy to 22 (lamp lumen/circuit watt)."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ckbBackSpaceSensor
        '
        Me.ckbBackSpaceSensor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ckbBackSpaceSensor.AutoSize = True
        Me.ckbBackSpaceSensor.Location = New System.Drawing.Point(190, 29)
        Me.ckbBackSpaceSensor.Name = "ckbBackSpaceSensor"
        Me.ckbBackSpaceSensor.Size = New System.Drawing.Size(121, 17)
        Me.ckbBackSpaceSensor.TabIndex = 20
        Me.ckbBackSpaceSensor.Text = "Back Space Sensor"
        Me.ckbBackSpaceSensor.UseVisualStyleBackColor = True
        '
        'lblMinIlluminance
        '
        Me.lblMinIlluminance.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblMinIlluminance.AutoSize = True
        Me.lblMinIlluminance.Location = New System.Drawing.Point(58, 81)
        Me.lblMinIlluminance.Name = "lblMinIlluminance"
        Me.lblMinIlluminance.Size = New System.Drawing.Size(126, 13)
        Me.lblMinIlluminance.TabIndex = 21
        Me.lblMinIlluminance.Text = "Minimum Illuminance (lux)"
        Me.lblMinIlluminance.Visible = False
        '
        'txtMinIlluminance
        '
        Me.txtMinIlluminance.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtMinIlluminance.Location = New System.Drawing.Point(190, 78)
        Me.txtMinIlluminance.Name = "txtMinIlluminance"
        Me.txtMinIlluminance.ReadOnly = True
        Me.txtMinIlluminance.Size = New System.Drawing.Size(100, 20)
        Me.txtMinIlluminance.TabIndex = 22
        Me.txtMinIlluminance.Visible = False
        '
        'txtLampEfficiencyPer100Lux
        '
        Me.txtLampEfficiencyPer100Lux.Location = New System.Drawing.Point(108, 109)
        Me.txtLampEfficiencyPer100Lux.Name = "txtLampEfficiencyPer100Lux"
        Me.txtLampEfficiencyPer100Lux.Size = New System.Drawing.Size(235, 20)
        Me.txtLampEfficiencyPer100Lux.TabIndex = 23
        '
        'btnLightingEfficiencyPer100LuxFunc
        '
        Me.btnLightingEfficiencyPer100LuxFunc.AutoSize = True
        Me.tlpPower.SetColumnSpan(Me.btnLightingEfficiencyPer100LuxFunc, 2)
        Me.btnLightingEfficiencyPer100LuxFunc.Location = New System.Drawing.Point(8, 86)
        Me.btnLightingEfficiencyPer100LuxFunc.Margin = New System.Windows.Forms.Padding(8, 8, 3, 3)
        Me.btnLightingEfficiencyPer100LuxFunc.Name = "btnLightingEfficiencyPer100LuxFunc"
        Me.btnLightingEfficiencyPer100LuxFunc.Size = New System.Drawing.Size(71, 17)
        Me.btnLightingEfficiencyPer100LuxFunc.TabIndex = 1
        Me.btnLightingEfficiencyPer100LuxFunc.TabStop = True
        Me.btnLightingEfficiencyPer100LuxFunc.Text = "Efficiency"
        Me.btnLightingEfficiencyPer100LuxFunc.UseVisualStyleBackColor = True
        '
        'cmdChanges
        '
        Me.cmdChanges.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdChanges.Location = New System.Drawing.Point(3, 3)
        Me.cmdChanges.Name = "cmdChanges"
        Me.cmdChanges.Size = New System.Drawing.Size(187, 37)
        Me.cmdChanges.TabIndex = 25
        Me.cmdChanges.Text = "Apply"
        Me.cmdChanges.UseVisualStyleBackColor = True
        '
        'grpControl
        '
        Me.grpControl.BackColor = System.Drawing.SystemColors.Control
        Me.grpControl.Controls.Add(Me.tlpControl)
        Me.grpControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpControl.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.grpControl.Location = New System.Drawing.Point(3, 3)
        Me.grpControl.Name = "grpControl"
        Me.grpControl.Size = New System.Drawing.Size(380, 115)
        Me.grpControl.TabIndex = 0
        Me.grpControl.TabStop = False
        Me.grpControl.Text = "Control Logic"
        '
        'tlpControl
        '
        Me.tlpControl.ColumnCount = 1
        Me.tlpControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpControl.Controls.Add(Me.cmbAPD, 0, 1)
        Me.tlpControl.Controls.Add(Me.Label1, 0, 0)
        Me.tlpControl.Controls.Add(Me.Label2, 0, 2)
        Me.tlpControl.Controls.Add(Me.cmbDaylightControl, 0, 3)
        Me.tlpControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpControl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tlpControl.Location = New System.Drawing.Point(3, 19)
        Me.tlpControl.Name = "tlpControl"
        Me.tlpControl.RowCount = 4
        Me.tlpControl.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpControl.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpControl.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpControl.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tlpControl.Size = New System.Drawing.Size(374, 93)
        Me.tlpControl.TabIndex = 0
        '
        'grpPower
        '
        Me.grpPower.Controls.Add(Me.tlpPower)
        Me.grpPower.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpPower.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpPower.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.grpPower.Location = New System.Drawing.Point(3, 124)
        Me.grpPower.Name = "grpPower"
        Me.grpPower.Size = New System.Drawing.Size(380, 160)
        Me.grpPower.TabIndex = 1
        Me.grpPower.TabStop = False
        Me.grpPower.Text = "Power Definition Method"
        '
        'tlpPower
        '
        Me.tlpPower.ColumnCount = 3
        Me.tlpPower.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.tlpPower.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpPower.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 273.0!))
        Me.tlpPower.Controls.Add(Me.btnLightingEfficiencyPer100LuxFunc, 0, 3)
        Me.tlpPower.Controls.Add(Me.Label6, 0, 4)
        Me.tlpPower.Controls.Add(Me.Label5, 0, 2)
        Me.tlpPower.Controls.Add(Me.lblLampType, 0, 1)
        Me.tlpPower.Controls.Add(Me.btnLightingEfficacyFunc, 0, 0)
        Me.tlpPower.Controls.Add(Me.cmbLampType, 1, 1)
        Me.tlpPower.Controls.Add(Me.txtLightingEfficacy, 2, 2)
        Me.tlpPower.Controls.Add(Me.txtLampEfficiencyPer100Lux, 2, 4)
        Me.tlpPower.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpPower.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlpPower.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tlpPower.Location = New System.Drawing.Point(3, 19)
        Me.tlpPower.Name = "tlpPower"
        Me.tlpPower.RowCount = 5
        Me.tlpPower.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPower.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpPower.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpPower.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPower.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.tlpPower.Size = New System.Drawing.Size(374, 138)
        Me.tlpPower.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.tlpPower.SetColumnSpan(Me.Label6, 2)
        Me.Label6.Location = New System.Drawing.Point(7, 109)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(95, 26)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Value" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(W/m² per 100 lux)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.tlpPower.SetColumnSpan(Me.Label5, 2)
        Me.Label5.Location = New System.Drawing.Point(6, 53)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 25)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Luminaire" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "lumens/circuit watt"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLampType
        '
        Me.lblLampType.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblLampType.AutoSize = True
        Me.lblLampType.Location = New System.Drawing.Point(17, 34)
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
        Me.tlpPower.SetColumnSpan(Me.cmbLampType, 2)
        Me.cmbLampType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLampType.FormattingEnabled = True
        Me.cmbLampType.Location = New System.Drawing.Point(83, 31)
        Me.cmbLampType.Name = "cmbLampType"
        Me.cmbLampType.Size = New System.Drawing.Size(260, 21)
        Me.cmbLampType.TabIndex = 2
        '
        'txtLightingEfficacy
        '
        Me.txtLightingEfficacy.Location = New System.Drawing.Point(108, 56)
        Me.txtLightingEfficacy.Name = "txtLightingEfficacy"
        Me.txtLightingEfficacy.Size = New System.Drawing.Size(235, 20)
        Me.txtLightingEfficacy.TabIndex = 3
        '
        'groupDF
        '
        Me.groupDF.Controls.Add(Me.tlpDF)
        Me.groupDF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupDF.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.groupDF.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.groupDF.Location = New System.Drawing.Point(3, 290)
        Me.groupDF.Name = "groupDF"
        Me.groupDF.Size = New System.Drawing.Size(380, 100)
        Me.groupDF.TabIndex = 2
        Me.groupDF.TabStop = False
        Me.groupDF.Text = "Daylight Factor (%)"
        '
        'tlpDF
        '
        Me.tlpDF.ColumnCount = 2
        Me.tlpDF.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 113.0!))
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
        Me.tlpDF.Size = New System.Drawing.Size(374, 78)
        Me.tlpDF.TabIndex = 0
        '
        'grpPar
        '
        Me.grpPar.Controls.Add(Me.tlpPar)
        Me.grpPar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpPar.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpPar.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.grpPar.Location = New System.Drawing.Point(3, 396)
        Me.grpPar.Name = "grpPar"
        Me.grpPar.Size = New System.Drawing.Size(380, 200)
        Me.grpPar.TabIndex = 3
        Me.grpPar.TabStop = False
        Me.grpPar.Text = "Parameters"
        '
        'tlpPar
        '
        Me.tlpPar.ColumnCount = 2
        Me.tlpPar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpPar.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpPar.Controls.Add(Me.txtTargetIlluminance, 1, 2)
        Me.tlpPar.Controls.Add(Me.ckbBackSpaceSensor, 1, 1)
        Me.tlpPar.Controls.Add(Me.lblMinIlluminance, 0, 3)
        Me.tlpPar.Controls.Add(Me.lblCutOff, 0, 6)
        Me.tlpPar.Controls.Add(Me.txtCutOff, 1, 6)
        Me.tlpPar.Controls.Add(Me.ckbPhotocell, 0, 5)
        Me.tlpPar.Controls.Add(Me.lblParasiticPower, 0, 4)
        Me.tlpPar.Controls.Add(Me.txtMinIlluminance, 1, 3)
        Me.tlpPar.Controls.Add(Me.txtMinPercent, 1, 0)
        Me.tlpPar.Controls.Add(Me.txtParasiticPower, 1, 4)
        Me.tlpPar.Controls.Add(Me.lblMinPercent, 0, 0)
        Me.tlpPar.Controls.Add(Me.Label4, 0, 2)
        Me.tlpPar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpPar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tlpPar.ForeColor = System.Drawing.SystemColors.ControlText
        Me.tlpPar.Location = New System.Drawing.Point(3, 19)
        Me.tlpPar.Name = "tlpPar"
        Me.tlpPar.RowCount = 7
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpPar.Size = New System.Drawing.Size(374, 178)
        Me.tlpPar.TabIndex = 0
        '
        'grpDL
        '
        Me.grpDL.Controls.Add(Me.tlpDL)
        Me.grpDL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpDL.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDL.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.grpDL.Location = New System.Drawing.Point(3, 602)
        Me.grpDL.Name = "grpDL"
        Me.grpDL.Size = New System.Drawing.Size(380, 130)
        Me.grpDL.TabIndex = 4
        Me.grpDL.TabStop = False
        Me.grpDL.Text = "Display Lighting"
        '
        'tlpDL
        '
        Me.tlpDL.ColumnCount = 2
        Me.tlpDL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpDL.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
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
        Me.tlpDL.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.tlpDL.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDL.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDL.Size = New System.Drawing.Size(374, 108)
        Me.tlpDL.TabIndex = 0
        '
        'TableLayoutPanel2
        '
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
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(386, 44)
        Me.TableLayoutPanel2.TabIndex = 5
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(196, 3)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(187, 37)
        Me.btnRefresh.TabIndex = 26
        Me.btnRefresh.Text = "Discard Changes"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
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
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(392, 791)
        Me.TableLayoutPanel3.TabIndex = 27
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.AutoScroll = True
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
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(386, 735)
        Me.TableLayoutPanel4.TabIndex = 28
        '
        'pnlLightEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Name = "pnlLightEdit"
        Me.Size = New System.Drawing.Size(392, 791)
        Me.grpControl.ResumeLayout(False)
        Me.tlpControl.ResumeLayout(False)
        Me.tlpControl.PerformLayout()
        Me.grpPower.ResumeLayout(False)
        Me.tlpPower.ResumeLayout(False)
        Me.tlpPower.PerformLayout()
        Me.groupDF.ResumeLayout(False)
        Me.tlpDF.ResumeLayout(False)
        Me.tlpDF.PerformLayout()
        Me.grpPar.ResumeLayout(False)
        Me.tlpPar.ResumeLayout(False)
        Me.tlpPar.PerformLayout()
        Me.grpDL.ResumeLayout(False)
        Me.tlpDL.ResumeLayout(False)
        Me.tlpDL.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.ResumeLayout(False)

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
    Friend WithEvents txtLampEfficiencyPer100Lux As TextBox
    Friend WithEvents btnLightingEfficiencyPer100LuxFunc As RadioButton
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
End Class
