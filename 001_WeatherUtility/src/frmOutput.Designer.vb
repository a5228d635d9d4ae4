<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOutput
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOutput = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.cbTemperature = New System.Windows.Forms.CheckBox()
        Me.cbHumidity = New System.Windows.Forms.CheckBox()
        Me.cbCloud = New System.Windows.Forms.CheckBox()
        Me.cbWind = New System.Windows.Forms.CheckBox()
        Me.cbSolarHoriz = New System.Windows.Forms.CheckBox()
        Me.cbSolarVertical = New System.Windows.Forms.CheckBox()
        Me.nudGSR = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.nudGSR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(12, 224)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(103, 37)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOutput
        '
        Me.btnOutput.Location = New System.Drawing.Point(226, 224)
        Me.btnOutput.Name = "btnOutput"
        Me.btnOutput.Size = New System.Drawing.Size(103, 37)
        Me.btnOutput.TabIndex = 1
        Me.btnOutput.Text = "Output"
        Me.btnOutput.UseVisualStyleBackColor = True
        '
        'cbTemperature
        '
        Me.cbTemperature.AutoSize = True
        Me.cbTemperature.Checked = True
        Me.cbTemperature.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbTemperature.Location = New System.Drawing.Point(13, 13)
        Me.cbTemperature.Name = "cbTemperature"
        Me.cbTemperature.Size = New System.Drawing.Size(112, 21)
        Me.cbTemperature.TabIndex = 2
        Me.cbTemperature.Text = "Temperature"
        Me.cbTemperature.UseVisualStyleBackColor = True
        '
        'cbHumidity
        '
        Me.cbHumidity.AutoSize = True
        Me.cbHumidity.Checked = True
        Me.cbHumidity.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbHumidity.Location = New System.Drawing.Point(13, 40)
        Me.cbHumidity.Name = "cbHumidity"
        Me.cbHumidity.Size = New System.Drawing.Size(84, 21)
        Me.cbHumidity.TabIndex = 3
        Me.cbHumidity.Text = "Humidity"
        Me.cbHumidity.UseVisualStyleBackColor = True
        '
        'cbCloud
        '
        Me.cbCloud.AutoSize = True
        Me.cbCloud.Checked = True
        Me.cbCloud.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbCloud.Location = New System.Drawing.Point(13, 67)
        Me.cbCloud.Name = "cbCloud"
        Me.cbCloud.Size = New System.Drawing.Size(66, 21)
        Me.cbCloud.TabIndex = 4
        Me.cbCloud.Text = "Cloud"
        Me.cbCloud.UseVisualStyleBackColor = True
        '
        'cbWind
        '
        Me.cbWind.AutoSize = True
        Me.cbWind.Checked = True
        Me.cbWind.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbWind.Location = New System.Drawing.Point(13, 94)
        Me.cbWind.Name = "cbWind"
        Me.cbWind.Size = New System.Drawing.Size(62, 21)
        Me.cbWind.TabIndex = 5
        Me.cbWind.Text = "Wind"
        Me.cbWind.UseVisualStyleBackColor = True
        '
        'cbSolarHoriz
        '
        Me.cbSolarHoriz.AutoSize = True
        Me.cbSolarHoriz.Checked = True
        Me.cbSolarHoriz.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbSolarHoriz.Location = New System.Drawing.Point(13, 121)
        Me.cbSolarHoriz.Name = "cbSolarHoriz"
        Me.cbSolarHoriz.Size = New System.Drawing.Size(280, 21)
        Me.cbSolarHoriz.TabIndex = 6
        Me.cbSolarHoriz.Text = "Solar Radiation on a Horizontal Surface"
        Me.cbSolarHoriz.UseVisualStyleBackColor = True
        '
        'cbSolarVertical
        '
        Me.cbSolarVertical.AutoSize = True
        Me.cbSolarVertical.Location = New System.Drawing.Point(13, 148)
        Me.cbSolarVertical.Name = "cbSolarVertical"
        Me.cbSolarVertical.Size = New System.Drawing.Size(258, 21)
        Me.cbSolarVertical.TabIndex = 7
        Me.cbSolarVertical.Text = "Solar Radiation on Vertical Surfaces"
        Me.cbSolarVertical.UseVisualStyleBackColor = True
        '
        'nudGSR
        '
        Me.nudGSR.DecimalPlaces = 2
        Me.nudGSR.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudGSR.Location = New System.Drawing.Point(35, 175)
        Me.nudGSR.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudGSR.Name = "nudGSR"
        Me.nudGSR.Size = New System.Drawing.Size(80, 22)
        Me.nudGSR.TabIndex = 8
        Me.nudGSR.Value = New Decimal(New Integer() {2, 0, 0, 65536})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(121, 177)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(172, 17)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Ground Solar Reflectance"
        '
        'frmOutput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(341, 273)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.nudGSR)
        Me.Controls.Add(Me.cbSolarVertical)
        Me.Controls.Add(Me.cbSolarHoriz)
        Me.Controls.Add(Me.cbWind)
        Me.Controls.Add(Me.cbCloud)
        Me.Controls.Add(Me.cbHumidity)
        Me.Controls.Add(Me.cbTemperature)
        Me.Controls.Add(Me.btnOutput)
        Me.Controls.Add(Me.btnCancel)
        Me.MaximumSize = New System.Drawing.Size(359, 320)
        Me.MinimumSize = New System.Drawing.Size(359, 320)
        Me.Name = "frmOutput"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Output Weather Data"
        CType(Me.nudGSR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOutput As Button
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents cbTemperature As CheckBox
    Friend WithEvents cbHumidity As CheckBox
    Friend WithEvents cbCloud As CheckBox
    Friend WithEvents cbWind As CheckBox
    Friend WithEvents cbSolarHoriz As CheckBox
    Friend WithEvents cbSolarVertical As CheckBox
    Friend WithEvents nudGSR As NumericUpDown
    Friend WithEvents Label1 As Label
End Class
