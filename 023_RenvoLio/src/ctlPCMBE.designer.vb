<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlPCMBE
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlPCMBE))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Table_PCMBE = New System.Windows.Forms.TableLayoutPanel()
        Me.buttonConSel = New System.Windows.Forms.Button()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.ConstructionLayer = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ConName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ConWidth = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ConConduct = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ConConvection = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ConVapour = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ConDensity = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ConSpecHeat = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ConDes = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PCMBEImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbnumLayers = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PCMComboBox = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbPCMwidth = New System.Windows.Forms.TextBox()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.rtbProductInfo = New System.Windows.Forms.RichTextBox()
        Me.pbProductImage = New System.Windows.Forms.PictureBox()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.lblpcmBEname = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.rbSubCon = New System.Windows.Forms.RadioButton()
        Me.rbSubMat = New System.Windows.Forms.RadioButton()
        Me.rbInsert = New System.Windows.Forms.RadioButton()
        Me.ProductImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.tblayers = New System.Windows.Forms.TextBox()
        Me.pcmCtrlToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.Table_PCMBE.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel7.SuspendLayout()
        CType(Me.pbProductImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Table_PCMBE)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(617, 433)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Phase change material set up:"
        '
        'Table_PCMBE
        '
        Me.Table_PCMBE.ColumnCount = 2
        Me.Table_PCMBE.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Table_PCMBE.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.Table_PCMBE.Controls.Add(Me.buttonConSel, 1, 8)
        Me.Table_PCMBE.Controls.Add(Me.ListView2, 0, 4)
        Me.Table_PCMBE.Controls.Add(Me.Panel4, 0, 5)
        Me.Table_PCMBE.Controls.Add(Me.Panel2, 0, 6)
        Me.Table_PCMBE.Controls.Add(Me.Panel6, 1, 6)
        Me.Table_PCMBE.Controls.Add(Me.Panel1, 1, 5)
        Me.Table_PCMBE.Controls.Add(Me.Panel7, 0, 7)
        Me.Table_PCMBE.Controls.Add(Me.Panel8, 0, 0)
        Me.Table_PCMBE.Controls.Add(Me.Panel9, 0, 1)
        Me.Table_PCMBE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Table_PCMBE.Location = New System.Drawing.Point(3, 16)
        Me.Table_PCMBE.Name = "Table_PCMBE"
        Me.Table_PCMBE.RowCount = 9
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.Table_PCMBE.Size = New System.Drawing.Size(611, 414)
        Me.Table_PCMBE.TabIndex = 36
        '
        'buttonConSel
        '
        Me.buttonConSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonConSel.Location = New System.Drawing.Point(501, 390)
        Me.buttonConSel.Name = "buttonConSel"
        Me.buttonConSel.Size = New System.Drawing.Size(107, 21)
        Me.buttonConSel.TabIndex = 37
        Me.buttonConSel.Text = "Confirm Selection"
        Me.buttonConSel.UseVisualStyleBackColor = True
        '
        'ListView2
        '
        Me.ListView2.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView2.CheckBoxes = True
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ConstructionLayer, Me.ConName, Me.ConWidth, Me.ConConduct, Me.ConConvection, Me.ConVapour, Me.ConDensity, Me.ConSpecHeat, Me.ConDes})
        Me.Table_PCMBE.SetColumnSpan(Me.ListView2, 2)
        Me.ListView2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView2.FullRowSelect = True
        Me.ListView2.Location = New System.Drawing.Point(3, 123)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(605, 88)
        Me.ListView2.SmallImageList = Me.PCMBEImageList
        Me.ListView2.TabIndex = 35
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'ConstructionLayer
        '
        Me.ConstructionLayer.Text = "Layer"
        Me.ConstructionLayer.Width = 64
        '
        'ConName
        '
        Me.ConName.Text = "M-Code"
        Me.ConName.Width = 100
        '
        'ConWidth
        '
        Me.ConWidth.Text = "Thickness (mm)"
        Me.ConWidth.Width = 65
        '
        'ConConduct
        '
        Me.ConConduct.Text = "Conductivity (W/mK)"
        '
        'ConConvection
        '
        Me.ConConvection.Text = "Convection Coefficient (W/m²K)"
        '
        'ConVapour
        '
        Me.ConVapour.Text = "Vapour Diffusion Factor"
        '
        'ConDensity
        '
        Me.ConDensity.Text = "Density (kg/m³)"
        '
        'ConSpecHeat
        '
        Me.ConSpecHeat.Text = "Specific Heat (J/kgK)"
        Me.ConSpecHeat.Width = 90
        '
        'ConDes
        '
        Me.ConDes.Text = "Description"
        Me.ConDes.Width = 64
        '
        'PCMBEImageList
        '
        Me.PCMBEImageList.ImageStream = CType(resources.GetObject("PCMBEImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.PCMBEImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.PCMBEImageList.Images.SetKeyName(0, "op1.ico")
        Me.PCMBEImageList.Images.SetKeyName(1, "gas1.ico")
        Me.PCMBEImageList.Images.SetKeyName(2, "tran1.ico")
        Me.PCMBEImageList.Images.SetKeyName(3, "op1_pcm.ico")
        Me.PCMBEImageList.Images.SetKeyName(4, "gas1_pcm.ico")
        Me.PCMBEImageList.Images.SetKeyName(5, "tran1_pcm.ico")
        Me.PCMBEImageList.Images.SetKeyName(6, "RALLETEC_pcm2.ico")
        Me.PCMBEImageList.Images.SetKeyName(7, "RALLETEC_pcm_gas2.ico")
        Me.PCMBEImageList.Images.SetKeyName(8, "RALLETEC_pcmMat.ico")
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.tbnumLayers)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(3, 217)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(305, 29)
        Me.Panel4.TabIndex = 36
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(148, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Number of PCM layers to add:"
        Me.pcmCtrlToolTip.SetToolTip(Me.Label3, "Please enter 1 or 2 phase change material layers.")
        '
        'tbnumLayers
        '
        Me.tbnumLayers.Location = New System.Drawing.Point(238, 3)
        Me.tbnumLayers.Name = "tbnumLayers"
        Me.tbnumLayers.Size = New System.Drawing.Size(62, 20)
        Me.tbnumLayers.TabIndex = 25
        Me.tbnumLayers.Text = "1"
        Me.tbnumLayers.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.PCMComboBox)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 252)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(305, 29)
        Me.Panel2.TabIndex = 42
        '
        'PCMComboBox
        '
        Me.PCMComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.PCMComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PCMComboBox.FormattingEnabled = True
        Me.PCMComboBox.Location = New System.Drawing.Point(98, 2)
        Me.PCMComboBox.MaxDropDownItems = 9
        Me.PCMComboBox.Name = "PCMComboBox"
        Me.PCMComboBox.Size = New System.Drawing.Size(202, 21)
        Me.PCMComboBox.TabIndex = 18
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(95, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "PCM material type:"
        Me.pcmCtrlToolTip.SetToolTip(Me.Label6, "Please select PCM material from library.")
        '
        'Panel6
        '
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(314, 252)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(294, 29)
        Me.Panel6.TabIndex = 43
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.tbPCMwidth)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(314, 217)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(294, 29)
        Me.Panel1.TabIndex = 41
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(266, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(15, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "m"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(174, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Total depth of PCM material added:"
        '
        'tbPCMwidth
        '
        Me.tbPCMwidth.Enabled = False
        Me.tbPCMwidth.Location = New System.Drawing.Point(210, 3)
        Me.tbPCMwidth.Name = "tbPCMwidth"
        Me.tbPCMwidth.Size = New System.Drawing.Size(50, 20)
        Me.tbPCMwidth.TabIndex = 25
        Me.tbPCMwidth.Text = "0.023"
        Me.tbPCMwidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.pcmCtrlToolTip.SetToolTip(Me.tbPCMwidth, "Displays the depth in metres of PCM to be added")
        '
        'Panel7
        '
        Me.Table_PCMBE.SetColumnSpan(Me.Panel7, 2)
        Me.Panel7.Controls.Add(Me.rtbProductInfo)
        Me.Panel7.Controls.Add(Me.pbProductImage)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(3, 287)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(605, 88)
        Me.Panel7.TabIndex = 44
        '
        'rtbProductInfo
        '
        Me.rtbProductInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbProductInfo.Location = New System.Drawing.Point(152, 0)
        Me.rtbProductInfo.Name = "rtbProductInfo"
        Me.rtbProductInfo.Size = New System.Drawing.Size(453, 88)
        Me.rtbProductInfo.TabIndex = 1
        Me.rtbProductInfo.Text = ""
        '
        'pbProductImage
        '
        Me.pbProductImage.Dock = System.Windows.Forms.DockStyle.Left
        Me.pbProductImage.Location = New System.Drawing.Point(0, 0)
        Me.pbProductImage.Name = "pbProductImage"
        Me.pbProductImage.Size = New System.Drawing.Size(152, 88)
        Me.pbProductImage.TabIndex = 0
        Me.pbProductImage.TabStop = False
        '
        'Panel8
        '
        Me.Table_PCMBE.SetColumnSpan(Me.Panel8, 2)
        Me.Panel8.Controls.Add(Me.lblpcmBEname)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(3, 3)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(605, 24)
        Me.Panel8.TabIndex = 45
        '
        'lblpcmBEname
        '
        Me.lblpcmBEname.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblpcmBEname.AutoSize = True
        Me.lblpcmBEname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpcmBEname.Location = New System.Drawing.Point(4, 11)
        Me.lblpcmBEname.Name = "lblpcmBEname"
        Me.lblpcmBEname.Size = New System.Drawing.Size(57, 13)
        Me.lblpcmBEname.TabIndex = 39
        Me.lblpcmBEname.Text = "BE name"
        '
        'Panel9
        '
        Me.Table_PCMBE.SetColumnSpan(Me.Panel9, 2)
        Me.Panel9.Controls.Add(Me.rbSubCon)
        Me.Panel9.Controls.Add(Me.rbSubMat)
        Me.Panel9.Controls.Add(Me.rbInsert)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(3, 33)
        Me.Panel9.Name = "Panel9"
        Me.Table_PCMBE.SetRowSpan(Me.Panel9, 3)
        Me.Panel9.Size = New System.Drawing.Size(605, 84)
        Me.Panel9.TabIndex = 46
        '
        'rbSubCon
        '
        Me.rbSubCon.AutoSize = True
        Me.rbSubCon.Location = New System.Drawing.Point(7, 64)
        Me.rbSubCon.Name = "rbSubCon"
        Me.rbSubCon.Size = New System.Drawing.Size(301, 17)
        Me.rbSubCon.TabIndex = 40
        Me.rbSubCon.TabStop = True
        Me.rbSubCon.Text = "Substitute Construction - Substitute the entire construction."
        Me.rbSubCon.UseVisualStyleBackColor = True
        '
        'rbSubMat
        '
        Me.rbSubMat.AutoSize = True
        Me.rbSubMat.Location = New System.Drawing.Point(7, 41)
        Me.rbSubMat.Name = "rbSubMat"
        Me.rbSubMat.Size = New System.Drawing.Size(313, 17)
        Me.rbSubMat.TabIndex = 39
        Me.rbSubMat.TabStop = True
        Me.rbSubMat.Text = "Substitute Material - Choose the material layer to be replaced."
        Me.rbSubMat.UseVisualStyleBackColor = True
        '
        'rbInsert
        '
        Me.rbInsert.AutoSize = True
        Me.rbInsert.Location = New System.Drawing.Point(7, 18)
        Me.rbInsert.Name = "rbInsert"
        Me.rbInsert.Size = New System.Drawing.Size(340, 17)
        Me.rbInsert.TabIndex = 38
        Me.rbInsert.TabStop = True
        Me.rbInsert.Text = "Insert - Choose the inner layer which is preceded by the PCM layer."
        Me.rbInsert.UseVisualStyleBackColor = True
        '
        'ProductImageList
        '
        Me.ProductImageList.ImageStream = CType(resources.GetObject("ProductImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ProductImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ProductImageList.Images.SetKeyName(0, "Armstrong CoolZone_16.png")
        Me.ProductImageList.Images.SetKeyName(1, "scherff_16.png")
        Me.ProductImageList.Images.SetKeyName(2, "rigips_16.png")
        Me.ProductImageList.Images.SetKeyName(3, "rigips_16.png")
        Me.ProductImageList.Images.SetKeyName(4, "ralletec_16.png")
        Me.ProductImageList.Images.SetKeyName(5, "sg weber_16.png")
        Me.ProductImageList.Images.SetKeyName(6, "sg weber_16.png")
        Me.ProductImageList.Images.SetKeyName(7, "ebb_16.png")
        Me.ProductImageList.Images.SetKeyName(8, "ebb_16.png")
        '
        'tblayers
        '
        Me.tblayers.Location = New System.Drawing.Point(238, 3)
        Me.tblayers.Name = "tblayers"
        Me.tblayers.Size = New System.Drawing.Size(50, 20)
        Me.tblayers.TabIndex = 25
        Me.tblayers.Text = "1"
        Me.tblayers.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ctlPCMBE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ctlPCMBE"
        Me.Size = New System.Drawing.Size(617, 433)
        Me.GroupBox1.ResumeLayout(False)
        Me.Table_PCMBE.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        CType(Me.pbProductImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblpcmBEname As System.Windows.Forms.Label
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ConstructionLayer As System.Windows.Forms.ColumnHeader
    Friend WithEvents ConName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ConWidth As System.Windows.Forms.ColumnHeader
    Friend WithEvents ConConduct As System.Windows.Forms.ColumnHeader
    Friend WithEvents ConConvection As System.Windows.Forms.ColumnHeader
    Friend WithEvents ConVapour As System.Windows.Forms.ColumnHeader
    Friend WithEvents ConDensity As System.Windows.Forms.ColumnHeader
    Friend WithEvents ConSpecHeat As System.Windows.Forms.ColumnHeader
    Friend WithEvents ConDes As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbnumLayers As System.Windows.Forms.TextBox
    Friend WithEvents tblayers As System.Windows.Forms.TextBox
    Friend WithEvents Table_PCMBE As TableLayoutPanel
    Friend WithEvents pcmCtrlToolTip As ToolTip
    Friend WithEvents PCMBEImageList As ImageList
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents tbPCMwidth As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents buttonConSel As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents PCMComboBox As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Panel6 As Panel
    Friend WithEvents ProductImageList As ImageList
    Friend WithEvents Panel7 As Panel
    Friend WithEvents rtbProductInfo As RichTextBox
    Friend WithEvents pbProductImage As PictureBox
    Friend WithEvents rbSubCon As RadioButton
    Friend WithEvents rbSubMat As RadioButton
    Friend WithEvents rbInsert As RadioButton
    Friend WithEvents Panel8 As Panel
    Friend WithEvents Panel9 As Panel
End Class
