<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AirscoopInfo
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
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.RichTxtBoxLabel1 = New System.Windows.Forms.RichTextBox()
        Me.rtbRainTxt = New System.Windows.Forms.RichTextBox()
        Me.rtbFireTxt = New System.Windows.Forms.RichTextBox()
        Me.rtbWindTxt = New System.Windows.Forms.RichTextBox()
        Me.rtbVentTxt = New System.Windows.Forms.RichTextBox()
        Me.rtbJalritecLink = New System.Windows.Forms.RichTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btOK = New System.Windows.Forms.Button()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.Jalritec_Logo
        Me.PictureBox2.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(244, 60)
        Me.PictureBox2.TabIndex = 26
        Me.PictureBox2.TabStop = False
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
        Me.RichTxtBoxLabel1.TabIndex = 27
        Me.RichTxtBoxLabel1.Text = "Jalritec Airscoop products achieve the following criteria:"
        '
        'rtbRainTxt
        '
        Me.rtbRainTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbRainTxt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbRainTxt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbRainTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbRainTxt.Location = New System.Drawing.Point(12, 108)
        Me.rtbRainTxt.Name = "rtbRainTxt"
        Me.rtbRainTxt.ReadOnly = True
        Me.rtbRainTxt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbRainTxt.Size = New System.Drawing.Size(458, 68)
        Me.rtbRainTxt.TabIndex = 28
        Me.rtbRainTxt.Text = "rain text"
        '
        'rtbFireTxt
        '
        Me.rtbFireTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbFireTxt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbFireTxt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbFireTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbFireTxt.Location = New System.Drawing.Point(12, 212)
        Me.rtbFireTxt.Name = "rtbFireTxt"
        Me.rtbFireTxt.ReadOnly = True
        Me.rtbFireTxt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbFireTxt.Size = New System.Drawing.Size(458, 34)
        Me.rtbFireTxt.TabIndex = 29
        Me.rtbFireTxt.Text = "fire text"
        '
        'rtbWindTxt
        '
        Me.rtbWindTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbWindTxt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbWindTxt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbWindTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbWindTxt.Location = New System.Drawing.Point(12, 282)
        Me.rtbWindTxt.Name = "rtbWindTxt"
        Me.rtbWindTxt.ReadOnly = True
        Me.rtbWindTxt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbWindTxt.Size = New System.Drawing.Size(458, 17)
        Me.rtbWindTxt.TabIndex = 30
        Me.rtbWindTxt.Text = "wind text"
        '
        'rtbVentTxt
        '
        Me.rtbVentTxt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbVentTxt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbVentTxt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbVentTxt.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbVentTxt.Location = New System.Drawing.Point(12, 335)
        Me.rtbVentTxt.Name = "rtbVentTxt"
        Me.rtbVentTxt.ReadOnly = True
        Me.rtbVentTxt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbVentTxt.Size = New System.Drawing.Size(458, 35)
        Me.rtbVentTxt.TabIndex = 31
        Me.rtbVentTxt.Text = "short-cicuiting text"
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
        Me.rtbJalritecLink.TabIndex = 32
        Me.rtbJalritecLink.Text = "http://www.jalritec.example/airscoop.html"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(9, 90)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(147, 15)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Class A rain rejection:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 194)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(202, 15)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "AA fire retardant classification:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 264)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(435, 15)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Wind resistance corressponding to 50 m/s (110 mph) wind loading:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 317)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(303, 15)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "Avoidance of 'short-circuiting' of ventilated air:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(9, 385)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(159, 13)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "For more information please see:"
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(364, 396)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(106, 26)
        Me.btOK.TabIndex = 38
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        Me.btOK.Visible = False
        '
        'AirscoopInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(482, 430)
        Me.ControlBox = False
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.rtbJalritecLink)
        Me.Controls.Add(Me.rtbVentTxt)
        Me.Controls.Add(Me.rtbWindTxt)
        Me.Controls.Add(Me.rtbFireTxt)
        Me.Controls.Add(Me.rtbRainTxt)
        Me.Controls.Add(Me.RichTxtBoxLabel1)
        Me.Controls.Add(Me.PictureBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "AirscoopInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Jalritec Airscoop performance benefits..."
        Me.TopMost = True
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents RichTxtBoxLabel1 As RichTextBox
    Friend WithEvents rtbRainTxt As RichTextBox
    Friend WithEvents rtbFireTxt As RichTextBox
    Friend WithEvents rtbWindTxt As RichTextBox
    Friend WithEvents rtbVentTxt As RichTextBox
    Friend WithEvents rtbJalritecLink As RichTextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents btOK As Button
End Class
