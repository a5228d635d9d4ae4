<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlStageWeather
    Inherits TasUserPeer.pnlBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlStageWeather))
        Me.tlp = New System.Windows.Forms.TableLayoutPanel()
        Me.grpCBDMWeather = New System.Windows.Forms.GroupBox()
        Me.chkbxShowCalibration = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnSelectWeather = New System.Windows.Forms.Button()
        Me.txtWeatherYear = New System.Windows.Forms.TextBox()
        Me.tabMaps = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMapDirectEff = New System.Windows.Forms.NumericUpDown()
        Me.PegoDirect = New Gigasoft.ProEssentials.Pego()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMapDiffuseEff = New System.Windows.Forms.NumericUpDown()
        Me.PegoDiffuse = New Gigasoft.ProEssentials.Pego()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.tlp.SuspendLayout()
        Me.grpCBDMWeather.SuspendLayout()
        Me.tabMaps.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.txtMapDirectEff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.txtMapDiffuseEff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlp
        '
        Me.tlp.ColumnCount = 1
        Me.tlp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp.Controls.Add(Me.grpCBDMWeather, 0, 0)
        Me.tlp.Controls.Add(Me.tabMaps, 0, 1)
        Me.tlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp.Location = New System.Drawing.Point(0, 0)
        Me.tlp.Name = "tlp"
        Me.tlp.RowCount = 3
        Me.tlp.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 0!))
        Me.tlp.Size = New System.Drawing.Size(559, 471)
        Me.tlp.TabIndex = 29
        '
        'grpCBDMWeather
        '
        Me.grpCBDMWeather.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCBDMWeather.BackColor = System.Drawing.SystemColors.Control
        Me.grpCBDMWeather.Controls.Add(Me.chkbxShowCalibration)
        Me.grpCBDMWeather.Controls.Add(Me.Label2)
        Me.grpCBDMWeather.Controls.Add(Me.btnSelectWeather)
        Me.grpCBDMWeather.Controls.Add(Me.txtWeatherYear)
        Me.grpCBDMWeather.Location = New System.Drawing.Point(3, 3)
        Me.grpCBDMWeather.Name = "grpCBDMWeather"
        Me.grpCBDMWeather.Size = New System.Drawing.Size(553, 75)
        Me.grpCBDMWeather.TabIndex = 29
        Me.grpCBDMWeather.TabStop = False
        Me.grpCBDMWeather.Text = "CBDM Weather Data"
        '
        'chkbxShowCalibration
        '
        Me.chkbxShowCalibration.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkbxShowCalibration.AutoSize = True
        Me.chkbxShowCalibration.Location = New System.Drawing.Point(83, 52)
        Me.chkbxShowCalibration.Name = "chkbxShowCalibration"
        Me.chkbxShowCalibration.Size = New System.Drawing.Size(105, 17)
        Me.chkbxShowCalibration.TabIndex = 18
        Me.chkbxShowCalibration.Text = "Show Calibration"
        Me.chkbxShowCalibration.UseVisualStyleBackColor = True
        Me.chkbxShowCalibration.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label2.Location = New System.Drawing.Point(10, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Weather File"
        '
        'btnSelectWeather
        '
        Me.btnSelectWeather.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectWeather.Image = CType(resources.GetObject("btnSelectWeather.Image"), System.Drawing.Image)
        Me.btnSelectWeather.Location = New System.Drawing.Point(520, 26)
        Me.btnSelectWeather.Name = "btnSelectWeather"
        Me.btnSelectWeather.Size = New System.Drawing.Size(27, 23)
        Me.btnSelectWeather.TabIndex = 17
        Me.btnSelectWeather.UseVisualStyleBackColor = True
        '
        'txtWeatherYear
        '
        Me.txtWeatherYear.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWeatherYear.Location = New System.Drawing.Point(83, 26)
        Me.txtWeatherYear.MinimumSize = New System.Drawing.Size(4, 21)
        Me.txtWeatherYear.Multiline = True
        Me.txtWeatherYear.Name = "txtWeatherYear"
        Me.txtWeatherYear.ReadOnly = True
        Me.txtWeatherYear.Size = New System.Drawing.Size(430, 21)
        Me.txtWeatherYear.TabIndex = 16
        '
        'tabMaps
        '
        Me.tabMaps.Controls.Add(Me.TabPage1)
        Me.tabMaps.Controls.Add(Me.TabPage2)
        Me.tabMaps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabMaps.Location = New System.Drawing.Point(3, 84)
        Me.tabMaps.Name = "tabMaps"
        Me.tabMaps.SelectedIndex = 0
        Me.tabMaps.Size = New System.Drawing.Size(553, 384)
        Me.tabMaps.TabIndex = 22
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtMapDirectEff)
        Me.TabPage1.Controls.Add(Me.PegoDirect)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(545, 358)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Direct Map"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Location = New System.Drawing.Point(380, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Radiation:Lux Map"
        '
        'txtMapDirectEff
        '
        Me.txtMapDirectEff.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMapDirectEff.Location = New System.Drawing.Point(482, 3)
        Me.txtMapDirectEff.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtMapDirectEff.Name = "txtMapDirectEff"
        Me.txtMapDirectEff.Size = New System.Drawing.Size(60, 20)
        Me.txtMapDirectEff.TabIndex = 1
        '
        'PegoDirect
        '
        Me.PegoDirect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PegoDirect.Location = New System.Drawing.Point(3, 3)
        Me.PegoDirect.Name = "PegoDirect"
        Me.PegoDirect.Size = New System.Drawing.Size(539, 352)
        Me.PegoDirect.TabIndex = 0
        Me.PegoDirect.Text = "Direct"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.txtMapDiffuseEff)
        Me.TabPage2.Controls.Add(Me.PegoDiffuse)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(545, 358)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Diffuse Map"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Location = New System.Drawing.Point(372, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 13)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Radiation:Lux Map"
        '
        'txtMapDiffuseEff
        '
        Me.txtMapDiffuseEff.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMapDiffuseEff.Location = New System.Drawing.Point(474, 3)
        Me.txtMapDiffuseEff.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtMapDiffuseEff.Name = "txtMapDiffuseEff"
        Me.txtMapDiffuseEff.Size = New System.Drawing.Size(60, 20)
        Me.txtMapDiffuseEff.TabIndex = 21
        '
        'PegoDiffuse
        '
        Me.PegoDiffuse.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PegoDiffuse.Location = New System.Drawing.Point(3, 3)
        Me.PegoDiffuse.Name = "PegoDiffuse"
        Me.PegoDiffuse.Size = New System.Drawing.Size(539, 352)
        Me.PegoDiffuse.TabIndex = 0
        Me.PegoDiffuse.Text = "Diffuse"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'pnlStageWeather
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tlp)
        Me.Name = "pnlStageWeather"
        Me.Size = New System.Drawing.Size(559, 471)
        Me.tlp.ResumeLayout(False)
        Me.grpCBDMWeather.ResumeLayout(False)
        Me.grpCBDMWeather.PerformLayout()
        Me.tabMaps.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.txtMapDirectEff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.txtMapDiffuseEff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlp As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents grpCBDMWeather As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSelectWeather As System.Windows.Forms.Button
    Friend WithEvents txtWeatherYear As System.Windows.Forms.TextBox
    Friend WithEvents PegoDiffuse As Gigasoft.ProEssentials.Pego
    Friend WithEvents tabMaps As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtMapDiffuseEff As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMapDirectEff As System.Windows.Forms.NumericUpDown
    Friend WithEvents PegoDirect As Gigasoft.ProEssentials.Pego
    Friend WithEvents chkbxShowCalibration As System.Windows.Forms.CheckBox
End Class
