<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PCMInfo
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btOK = New System.Windows.Forms.Button()
        Me.LabelbtmText = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rtbJalritecLink = New System.Windows.Forms.RichTextBox()
        Me.rtbInf4Txt = New System.Windows.Forms.RichTextBox()
        Me.rtbInf3Txt = New System.Windows.Forms.RichTextBox()
        Me.rtbInf2Txt = New System.Windows.Forms.RichTextBox()
        Me.rtbInf1Txt = New System.Windows.Forms.RichTextBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(491, 422)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(106, 26)
        Me.btOK.TabIndex = 51
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        Me.btOK.Visible = False
        '
        'LabelbtmText
        '
        Me.LabelbtmText.AutoSize = True
        Me.LabelbtmText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelbtmText.Location = New System.Drawing.Point(8, 411)
        Me.LabelbtmText.Name = "LabelbtmText"
        Me.LabelbtmText.Size = New System.Drawing.Size(159, 13)
        Me.LabelbtmText.TabIndex = 50
        Me.LabelbtmText.Text = "For more information please see:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(5, 323)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 15)
        Me.Label4.TabIndex = 49
        Me.Label4.Text = "Info 4:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(5, 257)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 15)
        Me.Label3.TabIndex = 48
        Me.Label3.Text = "Info 3:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(5, 191)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 15)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "Info 2:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 110)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 15)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "Info1:"
        '
        'rtbJalritecLink
        '
        Me.rtbJalritecLink.BackColor = System.Drawing.SystemColors.Control
        Me.rtbJalritecLink.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbJalritecLink.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbJalritecLink.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbJalritecLink.Location = New System.Drawing.Point(8, 427)
        Me.rtbJalritecLink.Name = "rtbJalritecLink"
        Me.rtbJalritecLink.ReadOnly = True
        Me.rtbJalritecLink.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbJalritecLink.Size = New System.Drawing.Size(346, 17)
        Me.rtbJalritecLink.TabIndex = 45
        Me.rtbJalritecLink.Text = "http://www.pcm-products.example"
        '
        'rtbInf4Txt
        '
        Me.rtbInf4Txt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbInf4Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbInf4Txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInf4Txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbInf4Txt.Location = New System.Drawing.Point(45, 341)
        Me.rtbInf4Txt.Name = "rtbInf4Txt"
        Me.rtbInf4Txt.ReadOnly = True
        Me.rtbInf4Txt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbInf4Txt.Size = New System.Drawing.Size(555, 57)
        Me.rtbInf4Txt.TabIndex = 44
        Me.rtbInf4Txt.Text = "Info 4 text"
        '
        'rtbInf3Txt
        '
        Me.rtbInf3Txt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbInf3Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbInf3Txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInf3Txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbInf3Txt.Location = New System.Drawing.Point(8, 275)
        Me.rtbInf3Txt.Name = "rtbInf3Txt"
        Me.rtbInf3Txt.ReadOnly = True
        Me.rtbInf3Txt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbInf3Txt.Size = New System.Drawing.Size(592, 45)
        Me.rtbInf3Txt.TabIndex = 43
        Me.rtbInf3Txt.Text = "Info 3 text"
        '
        'rtbInf2Txt
        '
        Me.rtbInf2Txt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbInf2Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbInf2Txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInf2Txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbInf2Txt.Location = New System.Drawing.Point(8, 209)
        Me.rtbInf2Txt.Name = "rtbInf2Txt"
        Me.rtbInf2Txt.ReadOnly = True
        Me.rtbInf2Txt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbInf2Txt.Size = New System.Drawing.Size(592, 45)
        Me.rtbInf2Txt.TabIndex = 42
        Me.rtbInf2Txt.Text = "Info 2 text"
        '
        'rtbInf1Txt
        '
        Me.rtbInf1Txt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbInf1Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbInf1Txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInf1Txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbInf1Txt.Location = New System.Drawing.Point(8, 128)
        Me.rtbInf1Txt.Name = "rtbInf1Txt"
        Me.rtbInf1Txt.ReadOnly = True
        Me.rtbInf1Txt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbInf1Txt.Size = New System.Drawing.Size(592, 60)
        Me.rtbInf1Txt.TabIndex = 41
        Me.rtbInf1Txt.Text = "Info1 text"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.RenvoLio.My.Resources.Resources.RAL
        Me.PictureBox2.Location = New System.Drawing.Point(8, 341)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(30, 57)
        Me.PictureBox2.TabIndex = 57
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.RenvoLio.My.Resources.Resources.Title___tag_line
        Me.PictureBox1.Location = New System.Drawing.Point(8, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(592, 86)
        Me.PictureBox1.TabIndex = 56
        Me.PictureBox1.TabStop = False
        '
        'PCMInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(609, 455)
        Me.ControlBox = False
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.LabelbtmText)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rtbJalritecLink)
        Me.Controls.Add(Me.rtbInf4Txt)
        Me.Controls.Add(Me.rtbInf3Txt)
        Me.Controls.Add(Me.rtbInf2Txt)
        Me.Controls.Add(Me.rtbInf1Txt)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "PCMInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RALLETEC™ Micronal® product information..."
        Me.TopMost = True
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents LabelbtmText As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rtbJalritecLink As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbInf4Txt As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbInf3Txt As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbInf2Txt As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbInf1Txt As System.Windows.Forms.RichTextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
End Class
