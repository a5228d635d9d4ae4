<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlOptions
    Inherits DesignDayWizard.pnlBase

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
        Me.tlpChooseDD = New System.Windows.Forms.TableLayoutPanel()
        Me.grpCreateDesignDays = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.chkHeatingDD = New System.Windows.Forms.CheckBox()
        Me.chkCoolingDD = New System.Windows.Forms.CheckBox()
        Me.grpWeatherOptions = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.radASHRAEWeather = New System.Windows.Forms.RadioButton()
        Me.radCustomWeather = New System.Windows.Forms.RadioButton()
        Me.tlpChooseDD.SuspendLayout()
        Me.grpCreateDesignDays.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.grpWeatherOptions.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpChooseDD
        '
        Me.tlpChooseDD.ColumnCount = 3
        Me.tlpChooseDD.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpChooseDD.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 500.0!))
        Me.tlpChooseDD.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpChooseDD.Controls.Add(Me.grpCreateDesignDays, 1, 1)
        Me.tlpChooseDD.Controls.Add(Me.grpWeatherOptions, 1, 3)
        Me.tlpChooseDD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpChooseDD.Location = New System.Drawing.Point(0, 0)
        Me.tlpChooseDD.Name = "tlpChooseDD"
        Me.tlpChooseDD.RowCount = 5
        Me.tlpChooseDD.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpChooseDD.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 125.0!))
        Me.tlpChooseDD.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.tlpChooseDD.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.tlpChooseDD.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.tlpChooseDD.Size = New System.Drawing.Size(712, 519)
        Me.tlpChooseDD.TabIndex = 1
        '
        'grpCreateDesignDays
        '
        Me.grpCreateDesignDays.Controls.Add(Me.TableLayoutPanel2)
        Me.grpCreateDesignDays.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpCreateDesignDays.Location = New System.Drawing.Point(109, 45)
        Me.grpCreateDesignDays.Name = "grpCreateDesignDays"
        Me.grpCreateDesignDays.Size = New System.Drawing.Size(494, 119)
        Me.grpCreateDesignDays.TabIndex = 2
        Me.grpCreateDesignDays.TabStop = False
        Me.grpCreateDesignDays.Text = "Design Days"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.chkHeatingDD, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.chkCoolingDD, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(488, 100)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'chkHeatingDD
        '
        Me.chkHeatingDD.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkHeatingDD.AutoSize = True
        Me.chkHeatingDD.Location = New System.Drawing.Point(3, 16)
        Me.chkHeatingDD.Name = "chkHeatingDD"
        Me.chkHeatingDD.Size = New System.Drawing.Size(164, 17)
        Me.chkHeatingDD.TabIndex = 0
        Me.chkHeatingDD.Text = "Create a Heating Design Day"
        Me.chkHeatingDD.UseVisualStyleBackColor = True
        '
        'chkCoolingDD
        '
        Me.chkCoolingDD.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkCoolingDD.AutoSize = True
        Me.chkCoolingDD.Location = New System.Drawing.Point(3, 66)
        Me.chkCoolingDD.Name = "chkCoolingDD"
        Me.chkCoolingDD.Size = New System.Drawing.Size(162, 17)
        Me.chkCoolingDD.TabIndex = 1
        Me.chkCoolingDD.Text = "Create a Cooling Design Day"
        Me.chkCoolingDD.UseVisualStyleBackColor = True
        '
        'grpWeatherOptions
        '
        Me.grpWeatherOptions.Controls.Add(Me.TableLayoutPanel1)
        Me.grpWeatherOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpWeatherOptions.Location = New System.Drawing.Point(109, 245)
        Me.grpWeatherOptions.Name = "grpWeatherOptions"
        Me.grpWeatherOptions.Size = New System.Drawing.Size(494, 144)
        Me.grpWeatherOptions.TabIndex = 3
        Me.grpWeatherOptions.TabStop = False
        Me.grpWeatherOptions.Text = "Weather Selection"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.radASHRAEWeather, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.radCustomWeather, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(488, 125)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'radASHRAEWeather
        '
        Me.radASHRAEWeather.Location = New System.Drawing.Point(3, 65)
        Me.radASHRAEWeather.Name = "radASHRAEWeather"
        Me.radASHRAEWeather.Size = New System.Drawing.Size(482, 52)
        Me.radASHRAEWeather.TabIndex = 1
        Me.radASHRAEWeather.TabStop = True
        Me.radASHRAEWeather.Text = "2017 ASHRAE Fundermentals Weather Data  - ©2017 ASHRAE, www.ashrae.org.  Used with" &
    " permission."
        Me.radASHRAEWeather.UseVisualStyleBackColor = True
        '
        'radCustomWeather
        '
        Me.radCustomWeather.AutoSize = True
        Me.radCustomWeather.Dock = System.Windows.Forms.DockStyle.Fill
        Me.radCustomWeather.Location = New System.Drawing.Point(3, 3)
        Me.radCustomWeather.Name = "radCustomWeather"
        Me.radCustomWeather.Size = New System.Drawing.Size(482, 56)
        Me.radCustomWeather.TabIndex = 0
        Me.radCustomWeather.TabStop = True
        Me.radCustomWeather.Text = "Custom Weather"
        Me.radCustomWeather.UseVisualStyleBackColor = True
        '
        'pnlOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlpChooseDD)
        Me.Name = "pnlOptions"
        Me.Size = New System.Drawing.Size(712, 519)
        Me.tlpChooseDD.ResumeLayout(False)
        Me.grpCreateDesignDays.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.grpWeatherOptions.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlpChooseDD As TableLayoutPanel
    Friend WithEvents chkHeatingDD As CheckBox
    Friend WithEvents chkCoolingDD As CheckBox
    Friend WithEvents grpCreateDesignDays As GroupBox
    Friend WithEvents grpWeatherOptions As GroupBox
    Friend WithEvents radASHRAEWeather As RadioButton
    Friend WithEvents radCustomWeather As RadioButton
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class
