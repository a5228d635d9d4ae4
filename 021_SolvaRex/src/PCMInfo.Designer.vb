<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PCMInfo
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
        Me.RichTxtBoxLabel1 = New System.Windows.Forms.RichTextBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.RichTxtBoxLabel2 = New System.Windows.Forms.RichTextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.rtbInf5Txt = New System.Windows.Forms.RichTextBox()
        Me.rtbLabelStar = New System.Windows.Forms.RichTextBox()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(374, 546)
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
        Me.LabelbtmText.Location = New System.Drawing.Point(5, 535)
        Me.LabelbtmText.Name = "LabelbtmText"
        Me.LabelbtmText.Size = New System.Drawing.Size(159, 13)
        Me.LabelbtmText.TabIndex = 50
        Me.LabelbtmText.Text = "For more information please see:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(5, 304)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 15)
        Me.Label4.TabIndex = 49
        Me.Label4.Text = "Info 4:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(5, 241)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 15)
        Me.Label3.TabIndex = 48
        Me.Label3.Text = "Info 3:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(5, 193)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 15)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "Info 2:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(5, 100)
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
        Me.rtbJalritecLink.Location = New System.Drawing.Point(8, 551)
        Me.rtbJalritecLink.Name = "rtbJalritecLink"
        Me.rtbJalritecLink.ReadOnly = True
        Me.rtbJalritecLink.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbJalritecLink.Size = New System.Drawing.Size(346, 17)
        Me.rtbJalritecLink.TabIndex = 45
        Me.rtbJalritecLink.Text = "http://www.product-site.example"
        '
        'rtbInf4Txt
        '
        Me.rtbInf4Txt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbInf4Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbInf4Txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInf4Txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbInf4Txt.Location = New System.Drawing.Point(8, 322)
        Me.rtbInf4Txt.Name = "rtbInf4Txt"
        Me.rtbInf4Txt.ReadOnly = True
        Me.rtbInf4Txt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbInf4Txt.Size = New System.Drawing.Size(472, 60)
        Me.rtbInf4Txt.TabIndex = 44
        Me.rtbInf4Txt.Text = "Info 4 text"
        '
        'rtbInf3Txt
        '
        Me.rtbInf3Txt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbInf3Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbInf3Txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInf3Txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbInf3Txt.Location = New System.Drawing.Point(8, 259)
        Me.rtbInf3Txt.Name = "rtbInf3Txt"
        Me.rtbInf3Txt.ReadOnly = True
        Me.rtbInf3Txt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbInf3Txt.Size = New System.Drawing.Size(472, 30)
        Me.rtbInf3Txt.TabIndex = 43
        Me.rtbInf3Txt.Text = "Info 3 text"
        '
        'rtbInf2Txt
        '
        Me.rtbInf2Txt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbInf2Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbInf2Txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInf2Txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbInf2Txt.Location = New System.Drawing.Point(8, 211)
        Me.rtbInf2Txt.Name = "rtbInf2Txt"
        Me.rtbInf2Txt.ReadOnly = True
        Me.rtbInf2Txt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbInf2Txt.Size = New System.Drawing.Size(472, 15)
        Me.rtbInf2Txt.TabIndex = 42
        Me.rtbInf2Txt.Text = "Info 2 text"
        '
        'rtbInf1Txt
        '
        Me.rtbInf1Txt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbInf1Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbInf1Txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInf1Txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbInf1Txt.Location = New System.Drawing.Point(8, 118)
        Me.rtbInf1Txt.Name = "rtbInf1Txt"
        Me.rtbInf1Txt.ReadOnly = True
        Me.rtbInf1Txt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbInf1Txt.Size = New System.Drawing.Size(472, 60)
        Me.rtbInf1Txt.TabIndex = 41
        Me.rtbInf1Txt.Text = "Info1 text"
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
        Me.RichTxtBoxLabel1.Size = New System.Drawing.Size(218, 25)
        Me.RichTxtBoxLabel1.TabIndex = 40
        Me.RichTxtBoxLabel1.Text = "RalteVioTM Tornera®"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources._1101_logo_tornera_final
        Me.PictureBox2.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(244, 60)
        Me.PictureBox2.TabIndex = 39
        Me.PictureBox2.TabStop = False
        '
        'RichTxtBoxLabel2
        '
        Me.RichTxtBoxLabel2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTxtBoxLabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RichTxtBoxLabel2.Enabled = False
        Me.RichTxtBoxLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTxtBoxLabel2.Location = New System.Drawing.Point(263, 43)
        Me.RichTxtBoxLabel2.Name = "RichTxtBoxLabel2"
        Me.RichTxtBoxLabel2.ReadOnly = True
        Me.RichTxtBoxLabel2.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichTxtBoxLabel2.Size = New System.Drawing.Size(213, 48)
        Me.RichTxtBoxLabel2.TabIndex = 52
        Me.RichTxtBoxLabel2.Text = " - A light weight solution to thermal mass in low inertia buildings"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(5, 397)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 15)
        Me.Label5.TabIndex = 54
        Me.Label5.Text = "Info 5:"
        '
        'rtbInf5Txt
        '
        Me.rtbInf5Txt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.rtbInf5Txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbInf5Txt.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbInf5Txt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbInf5Txt.Location = New System.Drawing.Point(8, 415)
        Me.rtbInf5Txt.Name = "rtbInf5Txt"
        Me.rtbInf5Txt.ReadOnly = True
        Me.rtbInf5Txt.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbInf5Txt.Size = New System.Drawing.Size(472, 45)
        Me.rtbInf5Txt.TabIndex = 53
        Me.rtbInf5Txt.Text = "Info 5 text"
        '
        'rtbLabelStar
        '
        Me.rtbLabelStar.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbLabelStar.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtbLabelStar.Enabled = False
        Me.rtbLabelStar.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbLabelStar.Location = New System.Drawing.Point(8, 475)
        Me.rtbLabelStar.Name = "rtbLabelStar"
        Me.rtbLabelStar.ReadOnly = True
        Me.rtbLabelStar.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtbLabelStar.Size = New System.Drawing.Size(472, 45)
        Me.rtbLabelStar.TabIndex = 55
        Me.rtbLabelStar.Text = "label star"
        '
        'PCMInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(492, 584)
        Me.ControlBox = False
        Me.Controls.Add(Me.rtbLabelStar)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.rtbInf5Txt)
        Me.Controls.Add(Me.RichTxtBoxLabel2)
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
        Me.Controls.Add(Me.RichTxtBoxLabel1)
        Me.Controls.Add(Me.PictureBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "PCMInfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "RalteVio Tornera product information..."
        Me.TopMost = True
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents RichTxtBoxLabel1 As System.Windows.Forms.RichTextBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents RichTxtBoxLabel2 As System.Windows.Forms.RichTextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents rtbInf5Txt As System.Windows.Forms.RichTextBox
    Friend WithEvents rtbLabelStar As System.Windows.Forms.RichTextBox
End Class
