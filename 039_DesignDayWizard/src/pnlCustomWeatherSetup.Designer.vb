<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlCustomWeatherSetup
    Inherits pnlBase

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
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.grpSelectWeatherMethod = New System.Windows.Forms.GroupBox()
        Me.tlpCDDWeatherMethod = New System.Windows.Forms.TableLayoutPanel()
        Me.radTBDAsSource = New System.Windows.Forms.RadioButton()
        Me.radGALDAVIAAsSource = New System.Windows.Forms.RadioButton()
        Me.lblGALDAVIAFilepath = New System.Windows.Forms.Label()
        Me.lblAvailableWeatherFiles = New System.Windows.Forms.Label()
        Me.txtGALDAVIAFilepath = New System.Windows.Forms.TextBox()
        Me.btnGALDAVIA = New System.Windows.Forms.Button()
        Me.cbxAvailableWeather = New System.Windows.Forms.ComboBox()
        Me.radXMLAsSource = New System.Windows.Forms.RadioButton()
        Me.grpPeakMethod = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.radDB = New System.Windows.Forms.RadioButton()
        Me.radRadiation = New System.Windows.Forms.RadioButton()
        Me.OpenFileDialogGALDAVIA = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpgCoolingWeatherSource = New System.Windows.Forms.TabPage()
        Me.tpgHeatingDesignCondition = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblExternalDrybulbTemp = New System.Windows.Forms.Label()
        Me.ntxtExtDB = New EDSL.Controls.NumericTextBox()
        Me.tpgCoolingDesignCondition = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.PegoWeather = New Gigasoft.ProEssentials.Pego()
        Me.lblDay = New System.Windows.Forms.Label()
        Me.cbxPeakDay = New System.Windows.Forms.ComboBox()
        Me.lblTempAdjust = New System.Windows.Forms.Label()
        Me.ntxtTempAdjust = New EDSL.Controls.NumericTextBox()
        Me.BtnTempAdjust = New System.Windows.Forms.Button()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.grpSelectWeatherMethod.SuspendLayout()
        Me.tlpCDDWeatherMethod.SuspendLayout()
        Me.grpPeakMethod.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpgCoolingWeatherSource.SuspendLayout()
        Me.tpgHeatingDesignCondition.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.tpgCoolingDesignCondition.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 3
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 700.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.grpSelectWeatherMethod, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.grpPeakMethod, 1, 3)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 5
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 270.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(698, 487)
        Me.TableLayoutPanel4.TabIndex = 2
        '
        'grpSelectWeatherMethod
        '
        Me.grpSelectWeatherMethod.Controls.Add(Me.tlpCDDWeatherMethod)
        Me.grpSelectWeatherMethod.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpSelectWeatherMethod.Location = New System.Drawing.Point(2, 19)
        Me.grpSelectWeatherMethod.Name = "grpSelectWeatherMethod"
        Me.grpSelectWeatherMethod.Size = New System.Drawing.Size(694, 264)
        Me.grpSelectWeatherMethod.TabIndex = 0
        Me.grpSelectWeatherMethod.TabStop = False
        Me.grpSelectWeatherMethod.Text = "Weather Data Source"
        '
        'tlpCDDWeatherMethod
        '
        Me.tlpCDDWeatherMethod.ColumnCount = 4
        Me.tlpCDDWeatherMethod.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.tlpCDDWeatherMethod.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 500.0!))
        Me.tlpCDDWeatherMethod.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.tlpCDDWeatherMethod.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpCDDWeatherMethod.Controls.Add(Me.radTBDAsSource, 0, 0)
        Me.tlpCDDWeatherMethod.Controls.Add(Me.radGALDAVIAAsSource, 0, 2)
        Me.tlpCDDWeatherMethod.Controls.Add(Me.lblGALDAVIAFilepath, 0, 3)
        Me.tlpCDDWeatherMethod.Controls.Add(Me.lblAvailableWeatherFiles, 0, 4)
        Me.tlpCDDWeatherMethod.Controls.Add(Me.txtGALDAVIAFilepath, 1, 3)
        Me.tlpCDDWeatherMethod.Controls.Add(Me.btnGALDAVIA, 2, 3)
        Me.tlpCDDWeatherMethod.Controls.Add(Me.cbxAvailableWeather, 1, 4)
        Me.tlpCDDWeatherMethod.Controls.Add(Me.radXMLAsSource, 0, 6)
        Me.tlpCDDWeatherMethod.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCDDWeatherMethod.Location = New System.Drawing.Point(3, 16)
        Me.tlpCDDWeatherMethod.Name = "tlpCDDWeatherMethod"
        Me.tlpCDDWeatherMethod.RowCount = 7
        Me.tlpCDDWeatherMethod.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.tlpCDDWeatherMethod.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpCDDWeatherMethod.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpCDDWeatherMethod.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpCDDWeatherMethod.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpCDDWeatherMethod.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpCDDWeatherMethod.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.tlpCDDWeatherMethod.Size = New System.Drawing.Size(688, 245)
        Me.tlpCDDWeatherMethod.TabIndex = 0
        '
        'radTBDAsSource
        '
        Me.radTBDAsSource.AutoSize = True
        Me.tlpCDDWeatherMethod.SetColumnSpan(Me.radTBDAsSource, 2)
        Me.radTBDAsSource.Location = New System.Drawing.Point(3, 3)
        Me.radTBDAsSource.Name = "radTBDAsSource"
        Me.radTBDAsSource.Size = New System.Drawing.Size(189, 17)
        Me.radTBDAsSource.TabIndex = 0
        Me.radTBDAsSource.TabStop = True
        Me.radTBDAsSource.Text = "Use the weather file in the TBD file"
        Me.radTBDAsSource.UseVisualStyleBackColor = True
        '
        'radGALDAVIAAsSource
        '
        Me.radGALDAVIAAsSource.AutoSize = True
        Me.tlpCDDWeatherMethod.SetColumnSpan(Me.radGALDAVIAAsSource, 2)
        Me.radGALDAVIAAsSource.Location = New System.Drawing.Point(3, 83)
        Me.radGALDAVIAAsSource.Name = "radGALDAVIAAsSource"
        Me.radGALDAVIAAsSource.Size = New System.Drawing.Size(312, 17)
        Me.radGALDAVIAAsSource.TabIndex = 1
        Me.radGALDAVIAAsSource.TabStop = True
        Me.radGALDAVIAAsSource.Text = "Use another weather file with the same latitude and longitude"
        Me.radGALDAVIAAsSource.UseVisualStyleBackColor = True
        '
        'lblGALDAVIAFilepath
        '
        Me.lblGALDAVIAFilepath.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblGALDAVIAFilepath.AutoSize = True
        Me.lblGALDAVIAFilepath.Enabled = False
        Me.lblGALDAVIAFilepath.Location = New System.Drawing.Point(3, 118)
        Me.lblGALDAVIAFilepath.Name = "lblGALDAVIAFilepath"
        Me.lblGALDAVIAFilepath.Size = New System.Drawing.Size(76, 13)
        Me.lblGALDAVIAFilepath.TabIndex = 2
        Me.lblGALDAVIAFilepath.Text = "GALDAVIA Filepath:"
        '
        'lblAvailableWeatherFiles
        '
        Me.lblAvailableWeatherFiles.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblAvailableWeatherFiles.AutoSize = True
        Me.lblAvailableWeatherFiles.Enabled = False
        Me.lblAvailableWeatherFiles.Location = New System.Drawing.Point(3, 148)
        Me.lblAvailableWeatherFiles.Name = "lblAvailableWeatherFiles"
        Me.lblAvailableWeatherFiles.Size = New System.Drawing.Size(121, 13)
        Me.lblAvailableWeatherFiles.TabIndex = 3
        Me.lblAvailableWeatherFiles.Text = "Available Weather Files:"
        '
        'txtGALDAVIAFilepath
        '
        Me.txtGALDAVIAFilepath.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtGALDAVIAFilepath.Enabled = False
        Me.txtGALDAVIAFilepath.Location = New System.Drawing.Point(133, 115)
        Me.txtGALDAVIAFilepath.Name = "txtGALDAVIAFilepath"
        Me.txtGALDAVIAFilepath.ReadOnly = True
        Me.txtGALDAVIAFilepath.Size = New System.Drawing.Size(494, 20)
        Me.txtGALDAVIAFilepath.TabIndex = 4
        '
        'btnGALDAVIA
        '
        Me.btnGALDAVIA.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnGALDAVIA.Enabled = False
        Me.btnGALDAVIA.Location = New System.Drawing.Point(633, 113)
        Me.btnGALDAVIA.Name = "btnGALDAVIA"
        Me.btnGALDAVIA.Size = New System.Drawing.Size(24, 24)
        Me.btnGALDAVIA.TabIndex = 5
        Me.btnGALDAVIA.Text = "..."
        Me.btnGALDAVIA.UseVisualStyleBackColor = True
        '
        'cbxAvailableWeather
        '
        Me.cbxAvailableWeather.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbxAvailableWeather.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAvailableWeather.Enabled = False
        Me.cbxAvailableWeather.FormattingEnabled = True
        Me.cbxAvailableWeather.Location = New System.Drawing.Point(133, 144)
        Me.cbxAvailableWeather.Name = "cbxAvailableWeather"
        Me.cbxAvailableWeather.Size = New System.Drawing.Size(494, 21)
        Me.cbxAvailableWeather.TabIndex = 6
        '
        'radXMLAsSource
        '
        Me.radXMLAsSource.AutoSize = True
        Me.tlpCDDWeatherMethod.SetColumnSpan(Me.radXMLAsSource, 3)
        Me.radXMLAsSource.Location = New System.Drawing.Point(3, 203)
        Me.radXMLAsSource.Name = "radXMLAsSource"
        Me.radXMLAsSource.Size = New System.Drawing.Size(202, 17)
        Me.radXMLAsSource.TabIndex = 7
        Me.radXMLAsSource.TabStop = True
        Me.radXMLAsSource.Text = "Use previously selected weather data"
        Me.radXMLAsSource.UseVisualStyleBackColor = True
        '
        'grpPeakMethod
        '
        Me.grpPeakMethod.Controls.Add(Me.TableLayoutPanel5)
        Me.grpPeakMethod.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpPeakMethod.Location = New System.Drawing.Point(2, 339)
        Me.grpPeakMethod.Name = "grpPeakMethod"
        Me.grpPeakMethod.Size = New System.Drawing.Size(694, 94)
        Me.grpPeakMethod.TabIndex = 1
        Me.grpPeakMethod.TabStop = False
        Me.grpPeakMethod.Text = "Select Days Based on Peak…"
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 5
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.radDB, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.radRadiation, 3, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(688, 75)
        Me.TableLayoutPanel5.TabIndex = 0
        '
        'radDB
        '
        Me.radDB.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.radDB.AutoSize = True
        Me.radDB.Location = New System.Drawing.Point(122, 29)
        Me.radDB.Name = "radDB"
        Me.radDB.Size = New System.Drawing.Size(127, 17)
        Me.radDB.TabIndex = 0
        Me.radDB.TabStop = True
        Me.radDB.Text = "Drybulb Temperature "
        Me.radDB.UseVisualStyleBackColor = True
        '
        'radRadiation
        '
        Me.radRadiation.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.radRadiation.AutoSize = True
        Me.radRadiation.Location = New System.Drawing.Point(372, 29)
        Me.radRadiation.Name = "radRadiation"
        Me.radRadiation.Size = New System.Drawing.Size(103, 17)
        Me.radRadiation.TabIndex = 1
        Me.radRadiation.TabStop = True
        Me.radRadiation.Text = "Global Radiation"
        Me.radRadiation.UseVisualStyleBackColor = True
        '
        'OpenFileDialogGALDAVIA
        '
        Me.OpenFileDialogGALDAVIA.FileName = "OpenFileDialog1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpgCoolingWeatherSource)
        Me.TabControl1.Controls.Add(Me.tpgHeatingDesignCondition)
        Me.TabControl1.Controls.Add(Me.tpgCoolingDesignCondition)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(712, 519)
        Me.TabControl1.TabIndex = 3
        '
        'tpgCoolingWeatherSource
        '
        Me.tpgCoolingWeatherSource.Controls.Add(Me.TableLayoutPanel4)
        Me.tpgCoolingWeatherSource.Location = New System.Drawing.Point(4, 22)
        Me.tpgCoolingWeatherSource.Name = "tpgCoolingWeatherSource"
        Me.tpgCoolingWeatherSource.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgCoolingWeatherSource.Size = New System.Drawing.Size(704, 493)
        Me.tpgCoolingWeatherSource.TabIndex = 0
        Me.tpgCoolingWeatherSource.Text = "TabPage1"
        Me.tpgCoolingWeatherSource.UseVisualStyleBackColor = True
        '
        'tpgHeatingDesignCondition
        '
        Me.tpgHeatingDesignCondition.Controls.Add(Me.TableLayoutPanel2)
        Me.tpgHeatingDesignCondition.Location = New System.Drawing.Point(4, 22)
        Me.tpgHeatingDesignCondition.Name = "tpgHeatingDesignCondition"
        Me.tpgHeatingDesignCondition.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgHeatingDesignCondition.Size = New System.Drawing.Size(704, 493)
        Me.tpgHeatingDesignCondition.TabIndex = 1
        Me.tpgHeatingDesignCondition.Text = "TabPage2"
        Me.tpgHeatingDesignCondition.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblExternalDrybulbTemp, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ntxtExtDB, 1, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 6
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(698, 487)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'lblExternalDrybulbTemp
        '
        Me.lblExternalDrybulbTemp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblExternalDrybulbTemp.AutoSize = True
        Me.lblExternalDrybulbTemp.Location = New System.Drawing.Point(3, 56)
        Me.lblExternalDrybulbTemp.Name = "lblExternalDrybulbTemp"
        Me.lblExternalDrybulbTemp.Size = New System.Drawing.Size(153, 13)
        Me.lblExternalDrybulbTemp.TabIndex = 1
        Me.lblExternalDrybulbTemp.Text = "External Drybulb Temperature: "
        '
        'ntxtExtDB
        '
        Me.ntxtExtDB.AllowDecimalSeperator = False
        Me.ntxtExtDB.AllowNegativeSign = False
        Me.ntxtExtDB.Enabled = False
        Me.ntxtExtDB.Location = New System.Drawing.Point(203, 53)
        Me.ntxtExtDB.Name = "ntxtExtDB"
        Me.ntxtExtDB.Size = New System.Drawing.Size(74, 20)
        Me.ntxtExtDB.TabIndex = 3
        '
        'tpgCoolingDesignCondition
        '
        Me.tpgCoolingDesignCondition.Controls.Add(Me.TableLayoutPanel1)
        Me.tpgCoolingDesignCondition.Location = New System.Drawing.Point(4, 22)
        Me.tpgCoolingDesignCondition.Name = "tpgCoolingDesignCondition"
        Me.tpgCoolingDesignCondition.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgCoolingDesignCondition.Size = New System.Drawing.Size(704, 493)
        Me.tpgCoolingDesignCondition.TabIndex = 2
        Me.tpgCoolingDesignCondition.Text = "TabPage3"
        Me.tpgCoolingDesignCondition.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 7
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 130.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PegoWeather, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblDay, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cbxPeakDay, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTempAdjust, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ntxtTempAdjust, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnTempAdjust, 5, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnReset, 6, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(698, 487)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'PegoWeather
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.PegoWeather, 7)
        Me.PegoWeather.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PegoWeather.Location = New System.Drawing.Point(3, 33)
        Me.PegoWeather.Name = "PegoWeather"
        Me.PegoWeather.Size = New System.Drawing.Size(692, 451)
        Me.PegoWeather.TabIndex = 0
        Me.PegoWeather.Text = "Pego1"
        '
        'lblDay
        '
        Me.lblDay.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblDay.AutoSize = True
        Me.lblDay.Location = New System.Drawing.Point(3, 8)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(71, 13)
        Me.lblDay.TabIndex = 1
        Me.lblDay.Text = "Selected Day"
        '
        'cbxPeakDay
        '
        Me.cbxPeakDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPeakDay.FormattingEnabled = True
        Me.cbxPeakDay.Location = New System.Drawing.Point(103, 3)
        Me.cbxPeakDay.Name = "cbxPeakDay"
        Me.cbxPeakDay.Size = New System.Drawing.Size(94, 21)
        Me.cbxPeakDay.TabIndex = 2
        '
        'lblTempAdjust
        '
        Me.lblTempAdjust.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblTempAdjust.AutoSize = True
        Me.lblTempAdjust.Location = New System.Drawing.Point(306, 8)
        Me.lblTempAdjust.Name = "lblTempAdjust"
        Me.lblTempAdjust.Size = New System.Drawing.Size(39, 13)
        Me.lblTempAdjust.TabIndex = 3
        Me.lblTempAdjust.Text = "Label1"
        '
        'ntxtTempAdjust
        '
        Me.ntxtTempAdjust.AllowDecimalSeperator = False
        Me.ntxtTempAdjust.AllowNegativeSign = False
        Me.ntxtTempAdjust.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ntxtTempAdjust.Location = New System.Drawing.Point(351, 5)
        Me.ntxtTempAdjust.Name = "ntxtTempAdjust"
        Me.ntxtTempAdjust.Size = New System.Drawing.Size(94, 20)
        Me.ntxtTempAdjust.TabIndex = 4
        '
        'BtnTempAdjust
        '
        Me.BtnTempAdjust.Location = New System.Drawing.Point(451, 3)
        Me.BtnTempAdjust.Name = "BtnTempAdjust"
        Me.BtnTempAdjust.Size = New System.Drawing.Size(144, 23)
        Me.BtnTempAdjust.TabIndex = 5
        Me.BtnTempAdjust.Text = "...Adjust"
        Me.BtnTempAdjust.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Enabled = False
        Me.btnReset.Location = New System.Drawing.Point(601, 3)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(75, 23)
        Me.btnReset.TabIndex = 6
        Me.btnReset.Text = "...Reset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'pnlCustomWeatherSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "pnlCustomWeatherSetup"
        Me.Size = New System.Drawing.Size(712, 519)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.grpSelectWeatherMethod.ResumeLayout(False)
        Me.tlpCDDWeatherMethod.ResumeLayout(False)
        Me.tlpCDDWeatherMethod.PerformLayout()
        Me.grpPeakMethod.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tpgCoolingWeatherSource.ResumeLayout(False)
        Me.tpgHeatingDesignCondition.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.tpgCoolingDesignCondition.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents grpSelectWeatherMethod As GroupBox
    Friend WithEvents tlpCDDWeatherMethod As TableLayoutPanel
    Friend WithEvents radTBDAsSource As RadioButton
    Friend WithEvents radGALDAVIAAsSource As RadioButton
    Friend WithEvents lblGALDAVIAFilepath As Label
    Friend WithEvents lblAvailableWeatherFiles As Label
    Friend WithEvents txtGALDAVIAFilepath As TextBox
    Friend WithEvents btnGALDAVIA As Button
    Friend WithEvents cbxAvailableWeather As ComboBox
    Friend WithEvents radXMLAsSource As RadioButton
    Friend WithEvents grpPeakMethod As GroupBox
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents radDB As RadioButton
    Friend WithEvents radRadiation As RadioButton
    Friend WithEvents OpenFileDialogGALDAVIA As OpenFileDialog
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents tpgCoolingWeatherSource As TabPage
    Friend WithEvents tpgHeatingDesignCondition As TabPage
    Friend WithEvents tpgCoolingDesignCondition As TabPage
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents PegoWeather As Gigasoft.ProEssentials.Pego
    Friend WithEvents lblDay As Label
    Friend WithEvents cbxPeakDay As ComboBox
    Friend WithEvents lblTempAdjust As Label
    Friend WithEvents ntxtTempAdjust As EDSL.Controls.NumericTextBox
    Friend WithEvents BtnTempAdjust As Button
    Friend WithEvents btnReset As Button
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents lblExternalDrybulbTemp As Label
    Friend WithEvents ntxtExtDB As EDSL.Controls.NumericTextBox
End Class
