<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnImportTasWYTWD = New System.Windows.Forms.Button()
        Me.btnImportTasWYTBD = New System.Windows.Forms.Button()
        Me.btnImportEPWTMY2 = New System.Windows.Forms.Button()
        Me.btnWriteTBD = New System.Windows.Forms.Button()
        Me.btnWriteExistingGALDAVIA = New System.Windows.Forms.Button()
        Me.btnWriteNewGALDAVIA = New System.Windows.Forms.Button()
        Me.btnCalcWBfromRHDB = New System.Windows.Forms.Button()
        Me.btnCalcRHfromWBDB = New System.Windows.Forms.Button()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.tbDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.tbLatitude = New System.Windows.Forms.TextBox()
        Me.tbLongitude = New System.Windows.Forms.TextBox()
        Me.tbTimeZone = New System.Windows.Forms.TextBox()
        Me.tbAltitude = New System.Windows.Forms.TextBox()
        Me.tbGroundTemp = New System.Windows.Forms.TextBox()
        Me.lblLatitude = New System.Windows.Forms.Label()
        Me.lblLongitude = New System.Windows.Forms.Label()
        Me.lblTimeZone = New System.Windows.Forms.Label()
        Me.lblAltitude = New System.Windows.Forms.Label()
        Me.lblGroundTemp = New System.Windows.Forms.Label()
        Me.btnCalcGroundTemp = New System.Windows.Forms.Button()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.tbYear = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.lblMiscInfo = New System.Windows.Forms.Label()
        Me.btnExcelOutput = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridView1.Location = New System.Drawing.Point(32, 159)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridView1.Size = New System.Drawing.Size(1188, 393)
        Me.DataGridView1.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(113, 52)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(112, 24)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(112, 24)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'btnImportTasWYTWD
        '
        Me.btnImportTasWYTWD.Location = New System.Drawing.Point(32, 601)
        Me.btnImportTasWYTWD.Name = "btnImportTasWYTWD"
        Me.btnImportTasWYTWD.Size = New System.Drawing.Size(297, 36)
        Me.btnImportTasWYTWD.TabIndex = 1
        Me.btnImportTasWYTWD.Text = "Import Tas Weather Year from GALDAVIA"
        Me.btnImportTasWYTWD.UseVisualStyleBackColor = True
        '
        'btnImportTasWYTBD
        '
        Me.btnImportTasWYTBD.Location = New System.Drawing.Point(32, 643)
        Me.btnImportTasWYTBD.Name = "btnImportTasWYTBD"
        Me.btnImportTasWYTBD.Size = New System.Drawing.Size(297, 36)
        Me.btnImportTasWYTBD.TabIndex = 2
        Me.btnImportTasWYTBD.Text = "Import Tas Weather Year from TBD"
        Me.btnImportTasWYTBD.UseVisualStyleBackColor = True
        '
        'btnImportEPWTMY2
        '
        Me.btnImportEPWTMY2.Location = New System.Drawing.Point(32, 559)
        Me.btnImportEPWTMY2.Name = "btnImportEPWTMY2"
        Me.btnImportEPWTMY2.Size = New System.Drawing.Size(297, 36)
        Me.btnImportEPWTMY2.TabIndex = 3
        Me.btnImportEPWTMY2.Text = "Import EPW or TMY2"
        Me.btnImportEPWTMY2.UseVisualStyleBackColor = True
        '
        'btnWriteTBD
        '
        Me.btnWriteTBD.Location = New System.Drawing.Point(944, 643)
        Me.btnWriteTBD.Name = "btnWriteTBD"
        Me.btnWriteTBD.Size = New System.Drawing.Size(276, 36)
        Me.btnWriteTBD.TabIndex = 4
        Me.btnWriteTBD.Text = "Write Weather Data to TBD"
        Me.btnWriteTBD.UseVisualStyleBackColor = True
        '
        'btnWriteExistingGALDAVIA
        '
        Me.btnWriteExistingGALDAVIA.Location = New System.Drawing.Point(944, 601)
        Me.btnWriteExistingGALDAVIA.Name = "btnWriteExistingGALDAVIA"
        Me.btnWriteExistingGALDAVIA.Size = New System.Drawing.Size(276, 36)
        Me.btnWriteExistingGALDAVIA.TabIndex = 5
        Me.btnWriteExistingGALDAVIA.Text = "Write Weather Data to Existing GALDAVIA"
        Me.btnWriteExistingGALDAVIA.UseVisualStyleBackColor = True
        '
        'btnWriteNewGALDAVIA
        '
        Me.btnWriteNewGALDAVIA.Location = New System.Drawing.Point(944, 559)
        Me.btnWriteNewGALDAVIA.Name = "btnWriteNewGALDAVIA"
        Me.btnWriteNewGALDAVIA.Size = New System.Drawing.Size(276, 36)
        Me.btnWriteNewGALDAVIA.TabIndex = 6
        Me.btnWriteNewGALDAVIA.Text = "Write Weather Data to new GALDAVIA"
        Me.btnWriteNewGALDAVIA.UseVisualStyleBackColor = True
        '
        'btnCalcWBfromRHDB
        '
        Me.btnCalcWBfromRHDB.Location = New System.Drawing.Point(546, 602)
        Me.btnCalcWBfromRHDB.Name = "btnCalcWBfromRHDB"
        Me.btnCalcWBfromRHDB.Size = New System.Drawing.Size(202, 36)
        Me.btnCalcWBfromRHDB.TabIndex = 7
        Me.btnCalcWBfromRHDB.Text = "Calculate Wet Bulb"
        Me.btnCalcWBfromRHDB.UseVisualStyleBackColor = True
        '
        'btnCalcRHfromWBDB
        '
        Me.btnCalcRHfromWBDB.Location = New System.Drawing.Point(546, 559)
        Me.btnCalcRHfromWBDB.Name = "btnCalcRHfromWBDB"
        Me.btnCalcRHfromWBDB.Size = New System.Drawing.Size(202, 36)
        Me.btnCalcRHfromWBDB.TabIndex = 8
        Me.btnCalcRHfromWBDB.Text = "Calculate RH"
        Me.btnCalcRHfromWBDB.UseVisualStyleBackColor = True
        '
        'tbName
        '
        Me.tbName.Location = New System.Drawing.Point(107, 22)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(296, 22)
        Me.tbName.TabIndex = 9
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(45, 25)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(45, 17)
        Me.lblName.TabIndex = 10
        Me.lblName.Text = "Name"
        '
        'tbDescription
        '
        Me.tbDescription.Location = New System.Drawing.Point(107, 50)
        Me.tbDescription.Multiline = True
        Me.tbDescription.Name = "tbDescription"
        Me.tbDescription.Size = New System.Drawing.Size(296, 90)
        Me.tbDescription.TabIndex = 11
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(11, 50)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(79, 17)
        Me.lblDescription.TabIndex = 12
        Me.lblDescription.Text = "Description"
        '
        'tbLatitude
        '
        Me.tbLatitude.Location = New System.Drawing.Point(437, 22)
        Me.tbLatitude.Name = "tbLatitude"
        Me.tbLatitude.Size = New System.Drawing.Size(100, 22)
        Me.tbLatitude.TabIndex = 13
        '
        'tbLongitude
        '
        Me.tbLongitude.Location = New System.Drawing.Point(437, 50)
        Me.tbLongitude.Name = "tbLongitude"
        Me.tbLongitude.Size = New System.Drawing.Size(100, 22)
        Me.tbLongitude.TabIndex = 14
        '
        'tbTimeZone
        '
        Me.tbTimeZone.Location = New System.Drawing.Point(437, 78)
        Me.tbTimeZone.Name = "tbTimeZone"
        Me.tbTimeZone.Size = New System.Drawing.Size(100, 22)
        Me.tbTimeZone.TabIndex = 15
        '
        'tbAltitude
        '
        Me.tbAltitude.Location = New System.Drawing.Point(755, 50)
        Me.tbAltitude.Name = "tbAltitude"
        Me.tbAltitude.Size = New System.Drawing.Size(100, 22)
        Me.tbAltitude.TabIndex = 16
        '
        'tbGroundTemp
        '
        Me.tbGroundTemp.Location = New System.Drawing.Point(755, 79)
        Me.tbGroundTemp.Name = "tbGroundTemp"
        Me.tbGroundTemp.Size = New System.Drawing.Size(100, 22)
        Me.tbGroundTemp.TabIndex = 17
        '
        'lblLatitude
        '
        Me.lblLatitude.AutoSize = True
        Me.lblLatitude.Location = New System.Drawing.Point(543, 25)
        Me.lblLatitude.Name = "lblLatitude"
        Me.lblLatitude.Size = New System.Drawing.Size(111, 17)
        Me.lblLatitude.TabIndex = 18
        Me.lblLatitude.Text = "Latitude (deg N)"
        '
        'lblLongitude
        '
        Me.lblLongitude.AutoSize = True
        Me.lblLongitude.Location = New System.Drawing.Point(543, 53)
        Me.lblLongitude.Name = "lblLongitude"
        Me.lblLongitude.Size = New System.Drawing.Size(122, 17)
        Me.lblLongitude.TabIndex = 19
        Me.lblLongitude.Text = "Longitude (deg E)"
        '
        'lblTimeZone
        '
        Me.lblTimeZone.AutoSize = True
        Me.lblTimeZone.Location = New System.Drawing.Point(543, 81)
        Me.lblTimeZone.Name = "lblTimeZone"
        Me.lblTimeZone.Size = New System.Drawing.Size(207, 17)
        Me.lblTimeZone.TabIndex = 20
        Me.lblTimeZone.Text = "Time Zone (Hrs ahead of GMT)"
        '
        'lblAltitude
        '
        Me.lblAltitude.AutoSize = True
        Me.lblAltitude.Location = New System.Drawing.Point(861, 53)
        Me.lblAltitude.Name = "lblAltitude"
        Me.lblAltitude.Size = New System.Drawing.Size(80, 17)
        Me.lblAltitude.TabIndex = 21
        Me.lblAltitude.Text = "Altitude (m)"
        '
        'lblGroundTemp
        '
        Me.lblGroundTemp.AutoSize = True
        Me.lblGroundTemp.Location = New System.Drawing.Point(861, 82)
        Me.lblGroundTemp.Name = "lblGroundTemp"
        Me.lblGroundTemp.Size = New System.Drawing.Size(189, 17)
        Me.lblGroundTemp.TabIndex = 22
        Me.lblGroundTemp.Text = "Ground Temperature (degC)"
        '
        'btnCalcGroundTemp
        '
        Me.btnCalcGroundTemp.Location = New System.Drawing.Point(546, 644)
        Me.btnCalcGroundTemp.Name = "btnCalcGroundTemp"
        Me.btnCalcGroundTemp.Size = New System.Drawing.Size(202, 36)
        Me.btnCalcGroundTemp.TabIndex = 23
        Me.btnCalcGroundTemp.Text = "Calculate Ground Temp."
        Me.btnCalcGroundTemp.UseVisualStyleBackColor = True
        '
        'lblYear
        '
        Me.lblYear.AutoSize = True
        Me.lblYear.Location = New System.Drawing.Point(861, 25)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(38, 17)
        Me.lblYear.TabIndex = 25
        Me.lblYear.Text = "Year"
        '
        'tbYear
        '
        Me.tbYear.Location = New System.Drawing.Point(755, 22)
        Me.tbYear.Name = "tbYear"
        Me.tbYear.Size = New System.Drawing.Size(100, 22)
        Me.tbYear.TabIndex = 24
        '
        'lblMiscInfo
        '
        Me.lblMiscInfo.AutoSize = True
        Me.lblMiscInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMiscInfo.ForeColor = System.Drawing.Color.Blue
        Me.lblMiscInfo.Location = New System.Drawing.Point(437, 122)
        Me.lblMiscInfo.Name = "lblMiscInfo"
        Me.lblMiscInfo.Size = New System.Drawing.Size(207, 17)
        Me.lblMiscInfo.TabIndex = 26
        Me.lblMiscInfo.Text = "This text should not appear"
        '
        'btnExcelOutput
        '
        Me.btnExcelOutput.Location = New System.Drawing.Point(944, 685)
        Me.btnExcelOutput.Name = "btnExcelOutput"
        Me.btnExcelOutput.Size = New System.Drawing.Size(276, 36)
        Me.btnExcelOutput.TabIndex = 27
        Me.btnExcelOutput.Text = "Output Weather Data to Excel"
        Me.btnExcelOutput.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1232, 733)
        Me.Controls.Add(Me.btnExcelOutput)
        Me.Controls.Add(Me.lblMiscInfo)
        Me.Controls.Add(Me.lblYear)
        Me.Controls.Add(Me.tbYear)
        Me.Controls.Add(Me.btnCalcGroundTemp)
        Me.Controls.Add(Me.lblGroundTemp)
        Me.Controls.Add(Me.lblAltitude)
        Me.Controls.Add(Me.lblTimeZone)
        Me.Controls.Add(Me.lblLongitude)
        Me.Controls.Add(Me.lblLatitude)
        Me.Controls.Add(Me.tbGroundTemp)
        Me.Controls.Add(Me.tbAltitude)
        Me.Controls.Add(Me.tbTimeZone)
        Me.Controls.Add(Me.tbLongitude)
        Me.Controls.Add(Me.tbLatitude)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.tbDescription)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.tbName)
        Me.Controls.Add(Me.btnCalcRHfromWBDB)
        Me.Controls.Add(Me.btnCalcWBfromRHDB)
        Me.Controls.Add(Me.btnWriteNewGALDAVIA)
        Me.Controls.Add(Me.btnWriteExistingGALDAVIA)
        Me.Controls.Add(Me.btnWriteTBD)
        Me.Controls.Add(Me.btnImportEPWTMY2)
        Me.Controls.Add(Me.btnImportTasWYTBD)
        Me.Controls.Add(Me.btnImportTasWYTWD)
        Me.Controls.Add(Me.DataGridView1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1250, 780)
        Me.MinimumSize = New System.Drawing.Size(1250, 750)
        Me.Name = "Form1"
        Me.Text = "Tas Weather Utility"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents btnImportTasWYTWD As Button
    Friend WithEvents btnImportTasWYTBD As Button
    Friend WithEvents btnImportEPWTMY2 As Button
    Friend WithEvents btnWriteTBD As Button
    Friend WithEvents btnWriteExistingGALDAVIA As Button
    Friend WithEvents btnWriteNewGALDAVIA As Button
    Friend WithEvents btnCalcWBfromRHDB As Button
    Friend WithEvents btnCalcRHfromWBDB As Button
    Friend WithEvents tbName As TextBox
    Friend WithEvents lblName As Label
    Friend WithEvents tbDescription As TextBox
    Friend WithEvents lblDescription As Label
    Friend WithEvents tbLatitude As TextBox
    Friend WithEvents tbLongitude As TextBox
    Friend WithEvents tbTimeZone As TextBox
    Friend WithEvents tbAltitude As TextBox
    Friend WithEvents tbGroundTemp As TextBox
    Friend WithEvents lblLatitude As Label
    Friend WithEvents lblLongitude As Label
    Friend WithEvents lblTimeZone As Label
    Friend WithEvents lblAltitude As Label
    Friend WithEvents lblGroundTemp As Label
    Friend WithEvents btnCalcGroundTemp As Button
    Friend WithEvents lblYear As Label
    Friend WithEvents tbYear As TextBox
    Friend WithEvents OpenFileDialog As OpenFileDialog
    Friend WithEvents SaveFileDialog As SaveFileDialog
    Friend WithEvents lblMiscInfo As Label
    Friend WithEvents btnExcelOutput As Button
End Class
