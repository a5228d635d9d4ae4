Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlZone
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlZone))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtVolume = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtFloorArea = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lvAir = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ScoopsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RichTextBoxAirscoop = New System.Windows.Forms.RichTextBox()
        Me.chkFacadeOpenings = New System.Windows.Forms.CheckBox()
        Me.cmdRemAir = New System.Windows.Forms.Button()
        Me.lvSun = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RichTextBoxSunscoop = New System.Windows.Forms.RichTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtExistingDF = New System.Windows.Forms.TextBox()
        Me.chkExistingDF = New System.Windows.Forms.CheckBox()
        Me.cmdRemSun = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtDescription)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtVolume)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtFloorArea)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtName)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 8)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(599, 119)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Basic details:"
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(536, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(18, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "m³"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(536, 35)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(18, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "m²"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDescription
        '
        Me.txtDescription.Enabled = False
        Me.txtDescription.Location = New System.Drawing.Point(133, 64)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(134, 20)
        Me.txtDescription.TabIndex = 7
        Me.txtDescription.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(64, 67)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(63, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Description:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtVolume
        '
        Me.txtVolume.Enabled = False
        Me.txtVolume.Location = New System.Drawing.Point(400, 64)
        Me.txtVolume.Name = "txtVolume"
        Me.txtVolume.Size = New System.Drawing.Size(134, 20)
        Me.txtVolume.TabIndex = 5
        Me.txtVolume.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(349, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Volume:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtFloorArea
        '
        Me.txtFloorArea.Enabled = False
        Me.txtFloorArea.Location = New System.Drawing.Point(400, 32)
        Me.txtFloorArea.Name = "txtFloorArea"
        Me.txtFloorArea.Size = New System.Drawing.Size(134, 20)
        Me.txtFloorArea.TabIndex = 3
        Me.txtFloorArea.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(337, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Floor area:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtName
        '
        Me.txtName.Enabled = False
        Me.txtName.Location = New System.Drawing.Point(133, 32)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(134, 20)
        Me.txtName.TabIndex = 1
        Me.txtName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(89, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lvAir
        '
        Me.lvAir.AllowDrop = True
        Me.lvAir.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvAir.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvAir.Location = New System.Drawing.Point(6, 83)
        Me.lvAir.Name = "lvAir"
        Me.lvAir.Size = New System.Drawing.Size(285, 165)
        Me.lvAir.SmallImageList = Me.ScoopsImageList
        Me.lvAir.TabIndex = 0
        Me.lvAir.UseCompatibleStateImageBehavior = False
        Me.lvAir.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Airscoops"
        Me.ColumnHeader1.Width = 240
        '
        'ScoopsImageList
        '
        Me.ScoopsImageList.ImageStream = CType(resources.GetObject("ScoopsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ScoopsImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ScoopsImageList.Images.SetKeyName(0, "Airscoop")
        Me.ScoopsImageList.Images.SetKeyName(1, "Sunscoop")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RichTextBoxAirscoop)
        Me.GroupBox2.Controls.Add(Me.chkFacadeOpenings)
        Me.GroupBox2.Controls.Add(Me.cmdRemAir)
        Me.GroupBox2.Controls.Add(Me.lvAir)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 133)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(296, 284)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Airscoops:"
        '
        'RichTextBoxAirscoop
        '
        Me.RichTextBoxAirscoop.BackColor = System.Drawing.SystemColors.Control
        Me.RichTextBoxAirscoop.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBoxAirscoop.Enabled = False
        Me.RichTextBoxAirscoop.Location = New System.Drawing.Point(32, 30)
        Me.RichTextBoxAirscoop.Name = "RichTextBoxAirscoop"
        Me.RichTextBoxAirscoop.Size = New System.Drawing.Size(258, 42)
        Me.RichTextBoxAirscoop.TabIndex = 7
        Me.RichTextBoxAirscoop.Text = "Opening windows/vents are being used in conjunction with Airscoops to ventilate t" & _
    "his zone"
        Me.RichTextBoxAirscoop.Visible = False
        '
        'chkFacadeOpenings
        '
        Me.chkFacadeOpenings.Location = New System.Drawing.Point(6, 19)
        Me.chkFacadeOpenings.Name = "chkFacadeOpenings"
        Me.chkFacadeOpenings.Size = New System.Drawing.Size(20, 53)
        Me.chkFacadeOpenings.TabIndex = 2
        Me.chkFacadeOpenings.UseVisualStyleBackColor = True
        Me.chkFacadeOpenings.Visible = False
        '
        'cmdRemAir
        '
        Me.cmdRemAir.Location = New System.Drawing.Point(133, 254)
        Me.cmdRemAir.Name = "cmdRemAir"
        Me.cmdRemAir.Size = New System.Drawing.Size(158, 21)
        Me.cmdRemAir.TabIndex = 1
        Me.cmdRemAir.Text = "Remove selected Airscoop"
        Me.cmdRemAir.UseVisualStyleBackColor = True
        '
        'lvSun
        '
        Me.lvSun.AllowDrop = True
        Me.lvSun.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.lvSun.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvSun.Location = New System.Drawing.Point(5, 83)
        Me.lvSun.Name = "lvSun"
        Me.lvSun.Size = New System.Drawing.Size(285, 165)
        Me.lvSun.SmallImageList = Me.ScoopsImageList
        Me.lvSun.TabIndex = 1
        Me.lvSun.UseCompatibleStateImageBehavior = False
        Me.lvSun.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Sunscoops"
        Me.ColumnHeader2.Width = 240
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RichTextBoxSunscoop)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.txtExistingDF)
        Me.GroupBox3.Controls.Add(Me.chkExistingDF)
        Me.GroupBox3.Controls.Add(Me.cmdRemSun)
        Me.GroupBox3.Controls.Add(Me.lvSun)
        Me.GroupBox3.Location = New System.Drawing.Point(312, 133)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(296, 284)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Sunscoops:"
        '
        'RichTextBoxSunscoop
        '
        Me.RichTextBoxSunscoop.BackColor = System.Drawing.SystemColors.Control
        Me.RichTextBoxSunscoop.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBoxSunscoop.Enabled = False
        Me.RichTextBoxSunscoop.Location = New System.Drawing.Point(30, 30)
        Me.RichTextBoxSunscoop.Name = "RichTextBoxSunscoop"
        Me.RichTextBoxSunscoop.Size = New System.Drawing.Size(184, 42)
        Me.RichTextBoxSunscoop.TabIndex = 6
        Me.RichTextBoxSunscoop.Text = "This zone has a known daylight factor without Sunscoops of:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(262, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(15, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "%"
        '
        'txtExistingDF
        '
        Me.txtExistingDF.Enabled = False
        Me.txtExistingDF.Location = New System.Drawing.Point(220, 35)
        Me.txtExistingDF.Name = "txtExistingDF"
        Me.txtExistingDF.Size = New System.Drawing.Size(34, 20)
        Me.txtExistingDF.TabIndex = 4
        '
        'chkExistingDF
        '
        Me.chkExistingDF.Enabled = False
        Me.chkExistingDF.Location = New System.Drawing.Point(6, 19)
        Me.chkExistingDF.Name = "chkExistingDF"
        Me.chkExistingDF.Size = New System.Drawing.Size(20, 53)
        Me.chkExistingDF.TabIndex = 3
        Me.chkExistingDF.UseVisualStyleBackColor = True
        '
        'cmdRemSun
        '
        Me.cmdRemSun.Location = New System.Drawing.Point(132, 254)
        Me.cmdRemSun.Name = "cmdRemSun"
        Me.cmdRemSun.Size = New System.Drawing.Size(158, 21)
        Me.cmdRemSun.TabIndex = 2
        Me.cmdRemSun.Text = "Remove selected Sunscoop"
        Me.cmdRemSun.UseVisualStyleBackColor = True
        '
        'ctlZone
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ctlZone"
        Me.Size = New System.Drawing.Size(617, 426)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtVolume As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtFloorArea As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lvAir As System.Windows.Forms.ListView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lvSun As System.Windows.Forms.ListView
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRemAir As System.Windows.Forms.Button
    Friend WithEvents cmdRemSun As System.Windows.Forms.Button
    Friend WithEvents chkFacadeOpenings As CheckBox
    Friend WithEvents chkExistingDF As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtExistingDF As TextBox
    Friend WithEvents ScoopsImageList As ImageList
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents RichTextBoxSunscoop As RichTextBox
    Friend WithEvents RichTextBoxAirscoop As RichTextBox
End Class
