<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreen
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
        Me.btOK = New System.Windows.Forms.Button()
        Me.RichTxtBoxDisc = New System.Windows.Forms.RichTextBox()
        Me.RichTxtBoxLabel1 = New System.Windows.Forms.RichTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.rtbEDSLcopyright = New System.Windows.Forms.RichTextBox()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(378, 426)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(106, 26)
        Me.btOK.TabIndex = 16
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        Me.btOK.Visible = False
        '
        'RichTxtBoxDisc
        '
        Me.RichTxtBoxDisc.BackColor = System.Drawing.SystemColors.Control
        Me.RichTxtBoxDisc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RichTxtBoxDisc.Cursor = System.Windows.Forms.Cursors.Default
        Me.RichTxtBoxDisc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTxtBoxDisc.Location = New System.Drawing.Point(12, 298)
        Me.RichTxtBoxDisc.Name = "RichTxtBoxDisc"
        Me.RichTxtBoxDisc.ReadOnly = True
        Me.RichTxtBoxDisc.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.RichTxtBoxDisc.Size = New System.Drawing.Size(472, 122)
        Me.RichTxtBoxDisc.TabIndex = 17
        Me.RichTxtBoxDisc.Text = "Warning:"
        '
        'RichTxtBoxLabel1
        '
        Me.RichTxtBoxLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.RichTxtBoxLabel1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTxtBoxLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RichTxtBoxLabel1.Enabled = False
        Me.RichTxtBoxLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTxtBoxLabel1.Location = New System.Drawing.Point(289, 123)
        Me.RichTxtBoxLabel1.Name = "RichTxtBoxLabel1"
        Me.RichTxtBoxLabel1.ReadOnly = True
        Me.RichTxtBoxLabel1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichTxtBoxLabel1.Size = New System.Drawing.Size(174, 20)
        Me.RichTxtBoxLabel1.TabIndex = 22
        Me.RichTxtBoxLabel1.Text = "Airscoop & Sunscoop"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(344, 146)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 20)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Builder"
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = My.Resources.Resources.TasRed
        Me.PictureBox4.Location = New System.Drawing.Point(399, 215)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(60, 61)
        Me.PictureBox4.TabIndex = 20
        Me.PictureBox4.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(289, 240)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 16)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "for use with"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(289, 188)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 18)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Version 2.0"
        '
        'PictureBox3
        '
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox3.Image = My.Resources.Resources.AirSun_3
        Me.PictureBox3.Location = New System.Drawing.Point(12, 93)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(236, 188)
        Me.PictureBox3.TabIndex = 23
        Me.PictureBox3.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.CYDAFEN_Logo
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(222, 60)
        Me.PictureBox1.TabIndex = 24
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.Jalritec_Logo
        Me.PictureBox2.Location = New System.Drawing.Point(240, 12)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(244, 60)
        Me.PictureBox2.TabIndex = 25
        Me.PictureBox2.TabStop = False
        '
        'rtbEDSLcopyright
        '
        Me.rtbEDSLcopyright.BackColor = System.Drawing.SystemColors.Control
        Me.rtbEDSLcopyright.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbEDSLcopyright.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbEDSLcopyright.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbEDSLcopyright.Location = New System.Drawing.Point(12, 434)
        Me.rtbEDSLcopyright.Name = "rtbEDSLcopyright"
        Me.rtbEDSLcopyright.ReadOnly = True
        Me.rtbEDSLcopyright.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbEDSLcopyright.Size = New System.Drawing.Size(346, 17)
        Me.rtbEDSLcopyright.TabIndex = 33
        Me.rtbEDSLcopyright.Text = "copyright"
        '
        'SplashScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 464)
        Me.ControlBox = False
        Me.Controls.Add(Me.rtbEDSLcopyright)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.RichTxtBoxLabel1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.RichTxtBoxDisc)
        Me.Controls.Add(Me.btOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplashScreen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents RichTxtBoxDisc As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTxtBoxLabel1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents rtbEDSLcopyright As System.Windows.Forms.RichTextBox
End Class
