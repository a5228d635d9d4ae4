<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlSun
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cmbModel = New System.Windows.Forms.ComboBox()
        Me.txtCleanliness = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelCleanliness = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.RadioButtonTwoBends = New System.Windows.Forms.RadioButton()
        Me.RadioButtonNoBends = New System.Windows.Forms.RadioButton()
        Me.RadioButtonOneBend = New System.Windows.Forms.RadioButton()
        Me.LabelBends = New System.Windows.Forms.Label()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.RadioButtonR95 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonR98 = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtLength = New System.Windows.Forms.TextBox()
        Me.cmbDomeType = New System.Windows.Forms.ComboBox()
        Me.SunPicBox = New System.Windows.Forms.PictureBox()
        Me.LabelBenDangle = New System.Windows.Forms.Label()
        Me.txtBenDangle = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblSunscoopNote = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        CType(Me.SunPicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Controls.Add(Me.SunPicBox)
        Me.GroupBox1.Controls.Add(Me.LabelBenDangle)
        Me.GroupBox1.Controls.Add(Me.txtBenDangle)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(528, 225)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Sunscoop details:"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.txtName, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbModel, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txtCleanliness, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelCleanliness, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelBends, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel6, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.txtLength, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.cmbDomeType, 1, 3)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 19)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(372, 200)
        Me.TableLayoutPanel1.TabIndex = 21
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(235, 3)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(134, 20)
        Me.txtName.TabIndex = 1
        Me.txtName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmbModel
        '
        Me.cmbModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModel.FormattingEnabled = True
        Me.cmbModel.Items.AddRange(New Object() {"250mm diameter", "350mm diameter", "450mm diameter", "530mm diameter", "885mm square", "885mm Sunstract"})
        Me.cmbModel.Location = New System.Drawing.Point(235, 31)
        Me.cmbModel.Name = "cmbModel"
        Me.cmbModel.Size = New System.Drawing.Size(134, 21)
        Me.cmbModel.TabIndex = 2
        '
        'txtCleanliness
        '
        Me.txtCleanliness.Location = New System.Drawing.Point(235, 115)
        Me.txtCleanliness.Name = "txtCleanliness"
        Me.txtCleanliness.Size = New System.Drawing.Size(134, 20)
        Me.txtCleanliness.TabIndex = 24
        Me.txtCleanliness.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(191, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelCleanliness
        '
        Me.LabelCleanliness.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelCleanliness.AutoSize = True
        Me.LabelCleanliness.Location = New System.Drawing.Point(109, 119)
        Me.LabelCleanliness.Name = "LabelCleanliness"
        Me.LabelCleanliness.Size = New System.Drawing.Size(120, 13)
        Me.LabelCleanliness.TabIndex = 23
        Me.LabelCleanliness.Text = "Cleanliness Factor (0-1):"
        Me.LabelCleanliness.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(74, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(155, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Jalritec Sunscoop Size (mm):"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.Controls.Add(Me.RadioButtonTwoBends, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.RadioButtonNoBends, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.RadioButtonOneBend, 1, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(235, 171)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(134, 26)
        Me.TableLayoutPanel3.TabIndex = 25
        '
        'RadioButtonTwoBends
        '
        Me.RadioButtonTwoBends.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButtonTwoBends.AutoSize = True
        Me.RadioButtonTwoBends.Location = New System.Drawing.Point(91, 4)
        Me.RadioButtonTwoBends.Name = "RadioButtonTwoBends"
        Me.RadioButtonTwoBends.Size = New System.Drawing.Size(31, 17)
        Me.RadioButtonTwoBends.TabIndex = 8
        Me.RadioButtonTwoBends.Tag = "2"
        Me.RadioButtonTwoBends.Text = "2"
        Me.RadioButtonTwoBends.UseVisualStyleBackColor = True
        '
        'RadioButtonNoBends
        '
        Me.RadioButtonNoBends.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButtonNoBends.AutoSize = True
        Me.RadioButtonNoBends.Checked = True
        Me.RadioButtonNoBends.Location = New System.Drawing.Point(3, 4)
        Me.RadioButtonNoBends.Name = "RadioButtonNoBends"
        Me.RadioButtonNoBends.Size = New System.Drawing.Size(31, 17)
        Me.RadioButtonNoBends.TabIndex = 6
        Me.RadioButtonNoBends.TabStop = True
        Me.RadioButtonNoBends.Tag = "0"
        Me.RadioButtonNoBends.Text = "0"
        Me.RadioButtonNoBends.UseVisualStyleBackColor = True
        '
        'RadioButtonOneBend
        '
        Me.RadioButtonOneBend.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButtonOneBend.AutoSize = True
        Me.RadioButtonOneBend.Location = New System.Drawing.Point(47, 4)
        Me.RadioButtonOneBend.Name = "RadioButtonOneBend"
        Me.RadioButtonOneBend.Size = New System.Drawing.Size(31, 17)
        Me.RadioButtonOneBend.TabIndex = 7
        Me.RadioButtonOneBend.Tag = "1"
        Me.RadioButtonOneBend.Text = "1"
        Me.RadioButtonOneBend.UseVisualStyleBackColor = True
        '
        'LabelBends
        '
        Me.LabelBends.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelBends.AutoSize = True
        Me.LabelBends.Location = New System.Drawing.Point(138, 177)
        Me.LabelBends.Name = "LabelBends"
        Me.LabelBends.Size = New System.Drawing.Size(91, 13)
        Me.LabelBends.TabIndex = 16
        Me.LabelBends.Text = "Number of bends:"
        Me.LabelBends.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 2
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.RadioButtonR95, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.RadioButtonR98, 1, 0)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(235, 143)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(134, 22)
        Me.TableLayoutPanel6.TabIndex = 32
        '
        'RadioButtonR95
        '
        Me.RadioButtonR95.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButtonR95.AutoSize = True
        Me.RadioButtonR95.Checked = True
        Me.RadioButtonR95.Location = New System.Drawing.Point(3, 3)
        Me.RadioButtonR95.Name = "RadioButtonR95"
        Me.RadioButtonR95.Size = New System.Drawing.Size(45, 16)
        Me.RadioButtonR95.TabIndex = 4
        Me.RadioButtonR95.TabStop = True
        Me.RadioButtonR95.Text = "95%"
        Me.RadioButtonR95.UseVisualStyleBackColor = True
        '
        'RadioButtonR98
        '
        Me.RadioButtonR98.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.RadioButtonR98.AutoSize = True
        Me.RadioButtonR98.Location = New System.Drawing.Point(70, 3)
        Me.RadioButtonR98.Name = "RadioButtonR98"
        Me.RadioButtonR98.Size = New System.Drawing.Size(45, 16)
        Me.RadioButtonR98.TabIndex = 5
        Me.RadioButtonR98.Text = "98%"
        Me.RadioButtonR98.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(105, 147)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(124, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Pipe internal reflectance:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(101, 63)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Height, h, on diagram (m):"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(164, 91)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 13)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Dome Type:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtLength
        '
        Me.txtLength.Location = New System.Drawing.Point(235, 59)
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(134, 20)
        Me.txtLength.TabIndex = 3
        Me.txtLength.Text = "1"
        Me.txtLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmbDomeType
        '
        Me.cmbDomeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDomeType.FormattingEnabled = True
        Me.cmbDomeType.Items.AddRange(New Object() {"Single Dome", "Twin Dome", "Triple Dome"})
        Me.cmbDomeType.Location = New System.Drawing.Point(235, 87)
        Me.cmbDomeType.Name = "cmbDomeType"
        Me.cmbDomeType.Size = New System.Drawing.Size(134, 21)
        Me.cmbDomeType.TabIndex = 22
        '
        'SunPicBox
        '
        Me.SunPicBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SunPicBox.Image = My.Resources.Resources.NoBendsWithLine
        Me.SunPicBox.Location = New System.Drawing.Point(384, 19)
        Me.SunPicBox.Name = "SunPicBox"
        Me.SunPicBox.Size = New System.Drawing.Size(135, 167)
        Me.SunPicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.SunPicBox.TabIndex = 6
        Me.SunPicBox.TabStop = False
        '
        'LabelBenDangle
        '
        Me.LabelBenDangle.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.LabelBenDangle.AutoSize = True
        Me.LabelBenDangle.Location = New System.Drawing.Point(384, 196)
        Me.LabelBenDangle.Name = "LabelBenDangle"
        Me.LabelBenDangle.Size = New System.Drawing.Size(64, 13)
        Me.LabelBenDangle.TabIndex = 20
        Me.LabelBenDangle.Text = "Bend angle:"
        Me.LabelBenDangle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtBenDangle
        '
        Me.txtBenDangle.Location = New System.Drawing.Point(451, 193)
        Me.txtBenDangle.Name = "txtBenDangle"
        Me.txtBenDangle.Size = New System.Drawing.Size(68, 20)
        Me.txtBenDangle.TabIndex = 9
        Me.txtBenDangle.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblSunscoopNote)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 236)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(528, 69)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Sunscoop model notes:"
        Me.GroupBox2.Visible = False
        '
        'lblSunscoopNote
        '
        Me.lblSunscoopNote.Location = New System.Drawing.Point(6, 16)
        Me.lblSunscoopNote.Name = "lblSunscoopNote"
        Me.lblSunscoopNote.Size = New System.Drawing.Size(513, 50)
        Me.lblSunscoopNote.TabIndex = 25
        Me.lblSunscoopNote.Text = "note text"
        '
        'ctlSun
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ctlSun"
        Me.Size = New System.Drawing.Size(568, 342)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        CType(Me.SunPicBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SunPicBox As System.Windows.Forms.PictureBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents cmbModel As System.Windows.Forms.ComboBox
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtBenDangle As System.Windows.Forms.TextBox
    Friend WithEvents LabelBends As System.Windows.Forms.Label
    Friend WithEvents LabelBenDangle As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtCleanliness As System.Windows.Forms.TextBox
    Friend WithEvents LabelCleanliness As System.Windows.Forms.Label
    Friend WithEvents cmbDomeType As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RadioButtonTwoBends As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonNoBends As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonOneBend As System.Windows.Forms.RadioButton
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RadioButtonR95 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonR98 As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSunscoopNote As System.Windows.Forms.Label

End Class
