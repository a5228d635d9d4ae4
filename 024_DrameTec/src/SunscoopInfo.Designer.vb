<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SunscoopInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.btOK = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.rtbJalritecLink = New System.Windows.Forms.RichTextBox()
        Me.rtbfurtherinfoTxt = New System.Windows.Forms.RichTextBox()
        Me.rtbUvalTxt = New System.Windows.Forms.RichTextBox()
        Me.rtbSunscoopTxt = New System.Windows.Forms.RichTextBox()
        Me.RichTxtBoxLabel1 = New System.Windows.Forms.RichTextBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(364, 396)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(106, 26)
        Me.btOK.TabIndex = 51
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        Me.btOK.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(9, 385)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(159, 13)
        Me.Label5.TabIndex = 50
        Me.Label5.Text = "For more information please see:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 336)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(134, 15)
        Me.Label2.TabIndex = 48
        Me.Label2.Text = "Further information:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 206)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(186, 15)
        Me.Label1.TabIndex = 47
        Me.Label1.Text = "Dome Thermal Conductivity:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(9, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(159, 15)
        Me.Label4.TabIndex = 46
        Me.Label4.Text = "Sunscoop performance:"
        '
        'rtbJalritecLink
        '
        Me.rtbJalritecLink.BackColor = System.Drawing.SystemColors.Control
        Me.rtbJalritecLink.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbJalritecLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbJalritecLink.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbJalritecLink.Location = New System.Drawing.Point(12, 401)
        Me.rtbJalritecLink.Name = "rtbJalritecLink"
        Me.rtbJalritecLink.ReadOnly = True
        Me.rtbJalritecLink.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbJalritecLink.Size = New System.Drawing.Size(346, 17)
        Me.rtbJalritecLink.TabIndex = 45
        Me.rtbJalritecLink.Text = "http://www.vent-products.example/sunscoop.html"
        '
        'rtbfurtherinfoTxt
        '
        Me.rtbfurtherinfoTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbfurtherinfoTxt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbfurtherinfoTxt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbfurtherinfoTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbfurtherinfoTxt.Location = New System.Drawing.Point(12, 354)
        Me.rtbfurtherinfoTxt.Name = "rtbfurtherinfoTxt"
        Me.rtbfurtherinfoTxt.ReadOnly = True
        Me.rtbfurtherinfoTxt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbfurtherinfoTxt.Size = New System.Drawing.Size(458, 16)
        Me.rtbfurtherinfoTxt.TabIndex = 43
        Me.rtbfurtherinfoTxt.Text = "further info text"
        '
        'rtbUvalTxt
        '
        Me.rtbUvalTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbUvalTxt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbUvalTxt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbUvalTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbUvalTxt.Location = New System.Drawing.Point(12, 224)
        Me.rtbUvalTxt.Name = "rtbUvalTxt"
        Me.rtbUvalTxt.ReadOnly = True
        Me.rtbUvalTxt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbUvalTxt.Size = New System.Drawing.Size(458, 96)
        Me.rtbUvalTxt.TabIndex = 42
        Me.rtbUvalTxt.Text = "u-value text"
        '
        'rtbSunscoopTxt
        '
        Me.rtbSunscoopTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbSunscoopTxt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbSunscoopTxt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbSunscoopTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbSunscoopTxt.Location = New System.Drawing.Point(12, 108)
        Me.rtbSunscoopTxt.Name = "rtbSunscoopTxt"
        Me.rtbSunscoopTxt.ReadOnly = True
        Me.rtbSunscoopTxt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbSunscoopTxt.Size = New System.Drawing.Size(458, 80)
        Me.rtbSunscoopTxt.TabIndex = 41
        Me.rtbSunscoopTxt.Text = "pipe text"
        '
        'RichTxtBoxLabel1
        '
        Me.RichTxtBoxLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.RichTxtBoxLabel1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTxtBoxLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RichTxtBoxLabel1.Enabled = False
        Me.RichTxtBoxLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTxtBoxLabel1.Location = New System.Drawing.Point(262, 12)
        Me.RichTxtBoxLabel1.Name = "RichTxtBoxLabel1"
        Me.RichTxtBoxLabel1.ReadOnly = True
        Me.RichTxtBoxLabel1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichTxtBoxLabel1.Size = New System.Drawing.Size(208, 60)
        Me.RichTxtBoxLabel1.TabIndex = 40
        Me.RichTxtBoxLabel1.Text = "Jalritec Sunscoop products information page:"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.DrameTec.My.Resources.Resources.Jalritec_Logo
        Me.PictureBox2.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(244, 60)
        Me.PictureBox2.TabIndex = 39
        Me.PictureBox2.TabStop = False
        '
        'SunscoopInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(482, 430)
        Me.ControlBox = False
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.rtbJalritecLink)
        Me.Controls.Add(Me.rtbfurtherinfoTxt)
        Me.Controls.Add(Me.rtbUvalTxt)
        Me.Controls.Add(Me.rtbSunscoopTxt)
        Me.Controls.Add(Me.RichTxtBoxLabel1)
        Me.Controls.Add(Me.PictureBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "SunscoopInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Jalritec Sunscoop product information...."
        Me.TopMost = True
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rtbJalritecLink As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbfurtherinfoTxt As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbUvalTxt As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbSunscoopTxt As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTxtBoxLabel1 As System.Windows.Forms.RichTextBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
End Class
