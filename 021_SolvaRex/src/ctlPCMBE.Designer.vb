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
        Me.Label4 = New System.Windows.Forms.Label()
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblpcmBEname = New System.Windows.Forms.Label()
        Me.buttonConSel = New System.Windows.Forms.Button()
        Me.tblayers = New System.Windows.Forms.TextBox()
        Me.pcmCtrlToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout
        Me.Table_PCMBE.SuspendLayout
        Me.Panel4.SuspendLayout
        Me.SuspendLayout
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Table_PCMBE)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(617, 433)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Phase change material set up:"
        '
        'Table_PCMBE
        '
        Me.Table_PCMBE.ColumnCount = 2
        Me.Table_PCMBE.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.Table_PCMBE.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300!))
        Me.Table_PCMBE.Controls.Add(Me.Label4, 0, 0)
        Me.Table_PCMBE.Controls.Add(Me.ListView2, 0, 3)
        Me.Table_PCMBE.Controls.Add(Me.Panel4, 1, 4)
        Me.Table_PCMBE.Controls.Add(Me.Label2, 0, 1)
        Me.Table_PCMBE.Controls.Add(Me.lblpcmBEname, 0, 2)
        Me.Table_PCMBE.Controls.Add(Me.buttonConSel, 1, 5)
        Me.Table_PCMBE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Table_PCMBE.Location = New System.Drawing.Point(3, 16)
        Me.Table_PCMBE.Name = "Table_PCMBE"
        Me.Table_PCMBE.RowCount = 6
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35!))
        Me.Table_PCMBE.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.Table_PCMBE.Size = New System.Drawing.Size(611, 414)
        Me.Table_PCMBE.TabIndex = 36
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label4.AutoSize = true
        Me.Table_PCMBE.SetColumnSpan(Me.Label4, 2)
        Me.Label4.Location = New System.Drawing.Point(3, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(495, 13)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = "Select the position of the phase change material(s) and set the number of layers "& _ 
    "to add at each position."
        '
        'ListView2
        '
        Me.ListView2.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView2.CheckBoxes = true
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ConstructionLayer, Me.ConName, Me.ConWidth, Me.ConConduct, Me.ConConvection, Me.ConVapour, Me.ConDensity, Me.ConSpecHeat, Me.ConDes})
        Me.Table_PCMBE.SetColumnSpan(Me.ListView2, 2)
        Me.ListView2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView2.FullRowSelect = true
        Me.ListView2.Location = New System.Drawing.Point(3, 93)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(605, 253)
        Me.ListView2.SmallImageList = Me.PCMBEImageList
        Me.ListView2.TabIndex = 35
        Me.ListView2.UseCompatibleStateImageBehavior = false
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
        Me.PCMBEImageList.ImageStream = CType(resources.GetObject("PCMBEImageList.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.PCMBEImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.PCMBEImageList.Images.SetKeyName(0, "op1.ico")
        Me.PCMBEImageList.Images.SetKeyName(1, "gas1.ico")
        Me.PCMBEImageList.Images.SetKeyName(2, "tran1.ico")
        Me.PCMBEImageList.Images.SetKeyName(3, "op1_pcm.ico")
        Me.PCMBEImageList.Images.SetKeyName(4, "gas1_pcm.ico")
        Me.PCMBEImageList.Images.SetKeyName(5, "tran1_pcm.ico")
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.tbnumLayers)
        Me.Panel4.Location = New System.Drawing.Point(314, 352)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(294, 29)
        Me.Panel4.TabIndex = 36
        '
        'Label3
        '
        Me.Label3.AutoSize = true
        Me.Label3.Location = New System.Drawing.Point(3, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(232, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Number of phase change material layers to add:"
        Me.pcmCtrlToolTip.SetToolTip(Me.Label3, "Please enter 1 or 2 phase change material layers.")
        '
        'tbnumLayers
        '
        Me.tbnumLayers.Location = New System.Drawing.Point(238, 3)
        Me.tbnumLayers.Name = "tbnumLayers"
        Me.tbnumLayers.Size = New System.Drawing.Size(50, 20)
        Me.tbnumLayers.TabIndex = 25
        Me.tbnumLayers.Text = "1"
        Me.tbnumLayers.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = true
        Me.Table_PCMBE.SetColumnSpan(Me.Label2, 2)
        Me.Label2.Location = New System.Drawing.Point(3, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(434, 13)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "Choose the inner layer preceding the phase change material layer and confirm your"& _ 
    " choice."
        '
        'lblpcmBEname
        '
        Me.lblpcmBEname.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblpcmBEname.AutoSize = true
        Me.Table_PCMBE.SetColumnSpan(Me.lblpcmBEname, 2)
        Me.lblpcmBEname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblpcmBEname.Location = New System.Drawing.Point(3, 68)
        Me.lblpcmBEname.Name = "lblpcmBEname"
        Me.lblpcmBEname.Size = New System.Drawing.Size(57, 13)
        Me.lblpcmBEname.TabIndex = 39
        Me.lblpcmBEname.Text = "BE name"
        '
        'buttonConSel
        '
        Me.buttonConSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.buttonConSel.Location = New System.Drawing.Point(497, 387)
        Me.buttonConSel.Name = "buttonConSel"
        Me.buttonConSel.Size = New System.Drawing.Size(111, 24)
        Me.buttonConSel.TabIndex = 37
        Me.buttonConSel.Text = "Confirm Selection"
        Me.buttonConSel.UseVisualStyleBackColor = true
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
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ctlPCMBE"
        Me.Size = New System.Drawing.Size(617, 433)
        Me.GroupBox1.ResumeLayout(false)
        Me.Table_PCMBE.ResumeLayout(false)
        Me.Table_PCMBE.PerformLayout
        Me.Panel4.ResumeLayout(false)
        Me.Panel4.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblpcmBEname As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents buttonConSel As System.Windows.Forms.Button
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
    Friend WithEvents tbnumLayers As TextBox
    Friend WithEvents tblayers As TextBox
    Friend WithEvents Table_PCMBE As TableLayoutPanel
    Friend WithEvents pcmCtrlToolTip As ToolTip
    Friend WithEvents PCMBEImageList As ImageList
End Class
