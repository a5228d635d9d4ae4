<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLightEdit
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblCutOff = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbAPD = New System.Windows.Forms.ComboBox()
        Me.cmbDaylightControl = New System.Windows.Forms.ComboBox()
        Me.txtCutOff = New System.Windows.Forms.TextBox()
        Me.txtTargetIlluminance = New System.Windows.Forms.TextBox()
        Me.cmbLampType = New System.Windows.Forms.ComboBox()
        Me.txtLightingEfficacy = New System.Windows.Forms.TextBox()
        Me.txtMinPercent = New System.Windows.Forms.TextBox()
        Me.txtParasiticPower = New System.Windows.Forms.TextBox()
        Me.ckbPhotocell = New System.Windows.Forms.CheckBox()
        Me.lblMinPercent = New System.Windows.Forms.Label()
        Me.lblParasiticPower = New System.Windows.Forms.Label()
        Me.groupDF = New System.Windows.Forms.GroupBox()
        Me.lblDaylightFactorMultiplier = New System.Windows.Forms.Label()
        Me.txtUserDF = New System.Windows.Forms.TextBox()
        Me.txtDesignDF = New System.Windows.Forms.TextBox()
        Me.btnUserMethod = New System.Windows.Forms.RadioButton()
        Me.btnBREMethod = New System.Windows.Forms.RadioButton()
        Me.lblDisplayLampEfficacy = New System.Windows.Forms.Label()
        Me.txtDisplayLightingEfficacy = New System.Windows.Forms.TextBox()
        Me.ckbATS = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblLampType = New System.Windows.Forms.Label()
        Me.ckbBackSpaceSensor = New System.Windows.Forms.CheckBox()
        Me.lblMinIlluminance = New System.Windows.Forms.Label()
        Me.txtMinIlluminance = New System.Windows.Forms.TextBox()
        Me.txtLampEfficiencyPer100Lux = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnLightingEfficiencyPer100LuxFunc = New System.Windows.Forms.RadioButton()
        Me.btnLightingEfficacyFunc = New System.Windows.Forms.RadioButton()
        Me.cmdChanges = New System.Windows.Forms.Button()
        Me.groupDF.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Automatic Presence Detection"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(77, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Daylight Control"
        '
        'lblCutOff
        '
        Me.lblCutOff.AutoSize = True
        Me.lblCutOff.Location = New System.Drawing.Point(66, 374)
        Me.lblCutOff.Name = "lblCutOff"
        Me.lblCutOff.Size = New System.Drawing.Size(85, 13)
        Me.lblCutOff.TabIndex = 2
        Me.lblCutOff.Text = "Area Cut Off (m²)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 296)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(147, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Target Room Illuminance (lux)"
        '
        'cmbAPD
        '
        Me.cmbAPD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAPD.FormattingEnabled = True
        Me.cmbAPD.Location = New System.Drawing.Point(177, 10)
        Me.cmbAPD.Name = "cmbAPD"
        Me.cmbAPD.Size = New System.Drawing.Size(222, 21)
        Me.cmbAPD.TabIndex = 0
        '
        'cmbDaylightControl
        '
        Me.cmbDaylightControl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDaylightControl.FormattingEnabled = True
        Me.cmbDaylightControl.Location = New System.Drawing.Point(177, 38)
        Me.cmbDaylightControl.Name = "cmbDaylightControl"
        Me.cmbDaylightControl.Size = New System.Drawing.Size(222, 21)
        Me.cmbDaylightControl.TabIndex = 1
        '
        'txtCutOff
        '
        Me.txtCutOff.Location = New System.Drawing.Point(174, 374)
        Me.txtCutOff.Name = "txtCutOff"
        Me.txtCutOff.ReadOnly = True
        Me.txtCutOff.Size = New System.Drawing.Size(100, 20)
        Me.txtCutOff.TabIndex = 12
        '
        'txtTargetIlluminance
        '
        Me.txtTargetIlluminance.Location = New System.Drawing.Point(174, 293)
        Me.txtTargetIlluminance.Name = "txtTargetIlluminance"
        Me.txtTargetIlluminance.ReadOnly = True
        Me.txtTargetIlluminance.Size = New System.Drawing.Size(100, 20)
        Me.txtTargetIlluminance.TabIndex = 9
        '
        'cmbLampType
        '
        Me.cmbLampType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLampType.FormattingEnabled = True
        Me.cmbLampType.Location = New System.Drawing.Point(177, 66)
        Me.cmbLampType.Name = "cmbLampType"
        Me.cmbLampType.Size = New System.Drawing.Size(355, 21)
        Me.cmbLampType.TabIndex = 2
        '
        'txtLightingEfficacy
        '
        Me.txtLightingEfficacy.Location = New System.Drawing.Point(165, 23)
        Me.txtLightingEfficacy.Name = "txtLightingEfficacy"
        Me.txtLightingEfficacy.Size = New System.Drawing.Size(165, 20)
        Me.txtLightingEfficacy.TabIndex = 3
        '
        'txtMinPercent
        '
        Me.txtMinPercent.Location = New System.Drawing.Point(431, 110)
        Me.txtMinPercent.Name = "txtMinPercent"
        Me.txtMinPercent.Size = New System.Drawing.Size(100, 20)
        Me.txtMinPercent.TabIndex = 4
        '
        'txtParasiticPower
        '
        Me.txtParasiticPower.Location = New System.Drawing.Point(174, 323)
        Me.txtParasiticPower.Name = "txtParasiticPower"
        Me.txtParasiticPower.Size = New System.Drawing.Size(100, 20)
        Me.txtParasiticPower.TabIndex = 10
        '
        'ckbPhotocell
        '
        Me.ckbPhotocell.AutoSize = True
        Me.ckbPhotocell.Location = New System.Drawing.Point(174, 350)
        Me.ckbPhotocell.Name = "ckbPhotocell"
        Me.ckbPhotocell.Size = New System.Drawing.Size(191, 17)
        Me.ckbPhotocell.TabIndex = 11
        Me.ckbPhotocell.Text = "PhotoCell Sensor is on Timer Clock"
        Me.ckbPhotocell.UseVisualStyleBackColor = True
        '
        'lblMinPercent
        '
        Me.lblMinPercent.AutoSize = True
        Me.lblMinPercent.Location = New System.Drawing.Point(360, 101)
        Me.lblMinPercent.Name = "lblMinPercent"
        Me.lblMinPercent.Size = New System.Drawing.Size(65, 39)
        Me.lblMinPercent.TabIndex = 14
        Me.lblMinPercent.Text = "Minimum " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Percentage " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Gain (%)"
        '
        'lblParasiticPower
        '
        Me.lblParasiticPower.AutoSize = True
        Me.lblParasiticPower.Location = New System.Drawing.Point(36, 323)
        Me.lblParasiticPower.Name = "lblParasiticPower"
        Me.lblParasiticPower.Size = New System.Drawing.Size(116, 13)
        Me.lblParasiticPower.TabIndex = 15
        Me.lblParasiticPower.Text = "Parasitic Power (W/m²)"
        '
        'groupDF
        '
        Me.groupDF.Controls.Add(Me.lblDaylightFactorMultiplier)
        Me.groupDF.Controls.Add(Me.txtUserDF)
        Me.groupDF.Controls.Add(Me.txtDesignDF)
        Me.groupDF.Controls.Add(Me.btnUserMethod)
        Me.groupDF.Controls.Add(Me.btnBREMethod)
        Me.groupDF.Location = New System.Drawing.Point(12, 197)
        Me.groupDF.Name = "groupDF"
        Me.groupDF.Size = New System.Drawing.Size(537, 76)
        Me.groupDF.TabIndex = 16
        Me.groupDF.TabStop = False
        Me.groupDF.Text = "Daylight Factor (%)"
        '
        'lblDaylightFactorMultiplier
        '
        Me.lblDaylightFactorMultiplier.AutoSize = True
        Me.lblDaylightFactorMultiplier.Location = New System.Drawing.Point(113, 55)
        Me.lblDaylightFactorMultiplier.Name = "lblDaylightFactorMultiplier"
        Me.lblDaylightFactorMultiplier.Size = New System.Drawing.Size(304, 13)
        Me.lblDaylightFactorMultiplier.TabIndex = 9
        Me.lblDaylightFactorMultiplier.Text = "Daylight Factor will be multiplied by 1.75 for this type of function"
        Me.lblDaylightFactorMultiplier.Visible = False
        '
        'txtUserDF
        '
        Me.txtUserDF.Location = New System.Drawing.Point(416, 22)
        Me.txtUserDF.Name = "txtUserDF"
        Me.txtUserDF.ReadOnly = True
        Me.txtUserDF.Size = New System.Drawing.Size(100, 20)
        Me.txtUserDF.TabIndex = 8
        '
        'txtDesignDF
        '
        Me.txtDesignDF.Location = New System.Drawing.Point(162, 22)
        Me.txtDesignDF.Name = "txtDesignDF"
        Me.txtDesignDF.ReadOnly = True
        Me.txtDesignDF.Size = New System.Drawing.Size(100, 20)
        Me.txtDesignDF.TabIndex = 7
        '
        'btnUserMethod
        '
        Me.btnUserMethod.AutoSize = True
        Me.btnUserMethod.Location = New System.Drawing.Point(308, 23)
        Me.btnUserMethod.Name = "btnUserMethod"
        Me.btnUserMethod.Size = New System.Drawing.Size(87, 17)
        Me.btnUserMethod.TabIndex = 6
        Me.btnUserMethod.TabStop = True
        Me.btnUserMethod.Text = "Source TBD:"
        Me.btnUserMethod.UseVisualStyleBackColor = True
        '
        'btnBREMethod
        '
        Me.btnBREMethod.AutoSize = True
        Me.btnBREMethod.Location = New System.Drawing.Point(55, 23)
        Me.btnBREMethod.Name = "btnBREMethod"
        Me.btnBREMethod.Size = New System.Drawing.Size(89, 17)
        Me.btnBREMethod.TabIndex = 5
        Me.btnBREMethod.TabStop = True
        Me.btnBREMethod.Text = "BRE Method:"
        Me.btnBREMethod.UseVisualStyleBackColor = True
        '
        'lblDisplayLampEfficacy
        '
        Me.lblDisplayLampEfficacy.AutoSize = True
        Me.lblDisplayLampEfficacy.Location = New System.Drawing.Point(20, 65)
        Me.lblDisplayLampEfficacy.Name = "lblDisplayLampEfficacy"
        Me.lblDisplayLampEfficacy.Size = New System.Drawing.Size(122, 26)
        Me.lblDisplayLampEfficacy.TabIndex = 9
        Me.lblDisplayLampEfficacy.Text = "Lighting Efficacy " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(lamp lumen/circuit watt)"
        '
        'txtDisplayLightingEfficacy
        '
        Me.txtDisplayLightingEfficacy.Location = New System.Drawing.Point(162, 69)
        Me.txtDisplayLightingEfficacy.Name = "txtDisplayLightingEfficacy"
        Me.txtDisplayLightingEfficacy.Size = New System.Drawing.Size(165, 20)
        Me.txtDisplayLightingEfficacy.TabIndex = 14
        '
        'ckbATS
        '
        Me.ckbATS.AutoSize = True
        Me.ckbATS.Location = New System.Drawing.Point(162, 99)
        Me.ckbATS.Name = "ckbATS"
        Me.ckbATS.Size = New System.Drawing.Size(148, 17)
        Me.ckbATS.TabIndex = 15
        Me.ckbATS.Text = "Automatic Time Switching"
        Me.ckbATS.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(397, 546)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 17
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(478, 546)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 18
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.lblDisplayLampEfficacy)
        Me.GroupBox2.Controls.Add(Me.txtDisplayLightingEfficacy)
        Me.GroupBox2.Controls.Add(Me.ckbATS)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 410)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(537, 130)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Display Lighting"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(508, 26)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "The NCM Activity determines if a Zone has Display Lighting. If the Zone in your r" & _
    "eal building does not have" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Display Lighting then set the Lighting Efficacy to 22 (lamp lumen/circuit w" & _
    "att)."
        '
        'lblLampType
        '
        Me.lblLampType.AutoSize = True
        Me.lblLampType.Location = New System.Drawing.Point(98, 69)
        Me.lblLampType.Name = "lblLampType"
        Me.lblLampType.Size = New System.Drawing.Size(60, 13)
        Me.lblLampType.TabIndex = 9
        Me.lblLampType.Text = "Lamp Type"
        '
        'ckbBackSpaceSensor
        '
        Me.ckbBackSpaceSensor.AutoSize = True
        Me.ckbBackSpaceSensor.Location = New System.Drawing.Point(363, 151)
        Me.ckbBackSpaceSensor.Name = "ckbBackSpaceSensor"
        Me.ckbBackSpaceSensor.Size = New System.Drawing.Size(121, 17)
        Me.ckbBackSpaceSensor.TabIndex = 20
        Me.ckbBackSpaceSensor.Text = "Back Space Sensor"
        Me.ckbBackSpaceSensor.UseVisualStyleBackColor = True
        '
        'lblMinIlluminance
        '
        Me.lblMinIlluminance.AutoSize = True
        Me.lblMinIlluminance.Location = New System.Drawing.Point(296, 296)
        Me.lblMinIlluminance.Name = "lblMinIlluminance"
        Me.lblMinIlluminance.Size = New System.Drawing.Size(126, 13)
        Me.lblMinIlluminance.TabIndex = 21
        Me.lblMinIlluminance.Text = "Minimum Illuminance (lux)"
        '
        'txtMinIlluminance
        '
        Me.txtMinIlluminance.Location = New System.Drawing.Point(428, 293)
        Me.txtMinIlluminance.Name = "txtMinIlluminance"
        Me.txtMinIlluminance.ReadOnly = True
        Me.txtMinIlluminance.Size = New System.Drawing.Size(100, 20)
        Me.txtMinIlluminance.TabIndex = 22
        '
        'txtLampEfficiencyPer100Lux
        '
        Me.txtLampEfficiencyPer100Lux.Location = New System.Drawing.Point(165, 56)
        Me.txtLampEfficiencyPer100Lux.Name = "txtLampEfficiencyPer100Lux"
        Me.txtLampEfficiencyPer100Lux.Size = New System.Drawing.Size(165, 20)
        Me.txtLampEfficiencyPer100Lux.TabIndex = 23
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnLightingEfficiencyPer100LuxFunc)
        Me.GroupBox1.Controls.Add(Me.txtLampEfficiencyPer100Lux)
        Me.GroupBox1.Controls.Add(Me.btnLightingEfficacyFunc)
        Me.GroupBox1.Controls.Add(Me.txtLightingEfficacy)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 93)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(342, 88)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Lighting Function Type"
        '
        'btnLightingEfficiencyPer100LuxFunc
        '
        Me.btnLightingEfficiencyPer100LuxFunc.AutoSize = True
        Me.btnLightingEfficiencyPer100LuxFunc.Location = New System.Drawing.Point(6, 50)
        Me.btnLightingEfficiencyPer100LuxFunc.Name = "btnLightingEfficiencyPer100LuxFunc"
        Me.btnLightingEfficiencyPer100LuxFunc.Size = New System.Drawing.Size(113, 30)
        Me.btnLightingEfficiencyPer100LuxFunc.TabIndex = 1
        Me.btnLightingEfficiencyPer100LuxFunc.TabStop = True
        Me.btnLightingEfficiencyPer100LuxFunc.Text = "Lighting Efficiency" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(W/m² per 100 lux)"
        Me.btnLightingEfficiencyPer100LuxFunc.UseVisualStyleBackColor = True
        '
        'btnLightingEfficacyFunc
        '
        Me.btnLightingEfficacyFunc.AutoSize = True
        Me.btnLightingEfficacyFunc.Location = New System.Drawing.Point(6, 17)
        Me.btnLightingEfficacyFunc.Name = "btnLightingEfficacyFunc"
        Me.btnLightingEfficacyFunc.Size = New System.Drawing.Size(159, 30)
        Me.btnLightingEfficacyFunc.TabIndex = 0
        Me.btnLightingEfficacyFunc.TabStop = True
        Me.btnLightingEfficacyFunc.Text = "Lighting Efficacy" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(luminaire lumen/circuit watt)"
        Me.btnLightingEfficacyFunc.UseVisualStyleBackColor = True
        '
        'cmdChanges
        '
        Me.cmdChanges.Location = New System.Drawing.Point(272, 546)
        Me.cmdChanges.Name = "cmdChanges"
        Me.cmdChanges.Size = New System.Drawing.Size(119, 23)
        Me.cmdChanges.TabIndex = 25
        Me.cmdChanges.Text = "Apply Changes Only"
        Me.cmdChanges.UseVisualStyleBackColor = True
        '
        'frmLightEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(564, 580)
        Me.Controls.Add(Me.cmdChanges)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtMinIlluminance)
        Me.Controls.Add(Me.lblMinIlluminance)
        Me.Controls.Add(Me.ckbBackSpaceSensor)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.groupDF)
        Me.Controls.Add(Me.lblParasiticPower)
        Me.Controls.Add(Me.lblMinPercent)
        Me.Controls.Add(Me.ckbPhotocell)
        Me.Controls.Add(Me.txtParasiticPower)
        Me.Controls.Add(Me.txtMinPercent)
        Me.Controls.Add(Me.lblLampType)
        Me.Controls.Add(Me.cmbLampType)
        Me.Controls.Add(Me.txtTargetIlluminance)
        Me.Controls.Add(Me.txtCutOff)
        Me.Controls.Add(Me.cmbDaylightControl)
        Me.Controls.Add(Me.cmbAPD)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblCutOff)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmLightEdit"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Edit Lighting Control"
        Me.groupDF.ResumeLayout(False)
        Me.groupDF.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblCutOff As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbAPD As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDaylightControl As System.Windows.Forms.ComboBox
    Friend WithEvents txtCutOff As System.Windows.Forms.TextBox
    Friend WithEvents txtTargetIlluminance As System.Windows.Forms.TextBox
    Friend WithEvents cmbLampType As System.Windows.Forms.ComboBox
    Friend WithEvents txtLightingEfficacy As System.Windows.Forms.TextBox
    Friend WithEvents txtMinPercent As System.Windows.Forms.TextBox
    Friend WithEvents txtParasiticPower As System.Windows.Forms.TextBox
    Friend WithEvents ckbPhotocell As System.Windows.Forms.CheckBox
    Friend WithEvents lblMinPercent As System.Windows.Forms.Label
    Friend WithEvents lblParasiticPower As System.Windows.Forms.Label
    Friend WithEvents groupDF As System.Windows.Forms.GroupBox
    Friend WithEvents txtUserDF As System.Windows.Forms.TextBox
    Friend WithEvents txtDesignDF As System.Windows.Forms.TextBox
    Friend WithEvents btnUserMethod As System.Windows.Forms.RadioButton
    Friend WithEvents btnBREMethod As System.Windows.Forms.RadioButton
    Friend WithEvents lblDisplayLampEfficacy As System.Windows.Forms.Label
    Friend WithEvents txtDisplayLightingEfficacy As System.Windows.Forms.TextBox
    Friend WithEvents ckbATS As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblLampType As System.Windows.Forms.Label
    Friend WithEvents ckbBackSpaceSensor As System.Windows.Forms.CheckBox
    Friend WithEvents lblMinIlluminance As System.Windows.Forms.Label
    Friend WithEvents txtMinIlluminance As System.Windows.Forms.TextBox
    Friend WithEvents lblDaylightFactorMultiplier As System.Windows.Forms.Label
    Friend WithEvents txtLampEfficiencyPer100Lux As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnLightingEfficiencyPer100LuxFunc As System.Windows.Forms.RadioButton
    Friend WithEvents btnLightingEfficacyFunc As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdChanges As System.Windows.Forms.Button
End Class
