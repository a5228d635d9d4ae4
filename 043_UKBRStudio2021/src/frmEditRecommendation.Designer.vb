<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmEditRecommendation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditRecommendation))
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbText = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbEnergyImpact = New System.Windows.Forms.ComboBox()
        Me.lblCO2Impact = New System.Windows.Forms.Label()
        Me.cmbCO2Impact = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbPayback = New System.Windows.Forms.ComboBox()
        Me.lblPaybackYears = New System.Windows.Forms.Label()
        Me.txtPaybackYears = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.tlpRecommendation = New System.Windows.Forms.TableLayoutPanel()
        Me.txtCustomText = New System.Windows.Forms.TextBox()
        Me.tlpOKCancel = New System.Windows.Forms.TableLayoutPanel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cmbCO2SavePound = New System.Windows.Forms.ComboBox()
        Me.lblCO2SavePound = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtRecCode = New System.Windows.Forms.TextBox()
        Me.tlpRecommendation.SuspendLayout()
        Me.tlpOKCancel.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbCategory
        '
        Me.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Location = New System.Drawing.Point(84, 3)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(121, 21)
        Me.cmbCategory.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(29, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Category"
        '
        'cmbText
        '
        Me.tlpRecommendation.SetColumnSpan(Me.cmbText, 4)
        Me.cmbText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmbText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbText.FormattingEnabled = True
        Me.cmbText.Location = New System.Drawing.Point(84, 30)
        Me.cmbText.Name = "cmbText"
        Me.cmbText.Size = New System.Drawing.Size(375, 21)
        Me.cmbText.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(50, 34)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Text"
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 132)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Energy Impact"
        '
        'cmbEnergyImpact
        '
        Me.cmbEnergyImpact.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEnergyImpact.FormattingEnabled = True
        Me.cmbEnergyImpact.Location = New System.Drawing.Point(84, 128)
        Me.cmbEnergyImpact.Name = "cmbEnergyImpact"
        Me.cmbEnergyImpact.Size = New System.Drawing.Size(121, 21)
        Me.cmbEnergyImpact.TabIndex = 7
        '
        'lblCO2Impact
        '
        Me.lblCO2Impact.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCO2Impact.AutoSize = True
        Me.lblCO2Impact.Location = New System.Drawing.Point(15, 159)
        Me.lblCO2Impact.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.lblCO2Impact.Name = "lblCO2Impact"
        Me.lblCO2Impact.Size = New System.Drawing.Size(63, 13)
        Me.lblCO2Impact.TabIndex = 6
        Me.lblCO2Impact.Text = "CO2 Impact"
        '
        'cmbCO2Impact
        '
        Me.cmbCO2Impact.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCO2Impact.FormattingEnabled = True
        Me.cmbCO2Impact.Location = New System.Drawing.Point(84, 155)
        Me.cmbCO2Impact.Name = "cmbCO2Impact"
        Me.cmbCO2Impact.Size = New System.Drawing.Size(121, 21)
        Me.cmbCO2Impact.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(29, 192)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Payback"
        '
        'cmbPayback
        '
        Me.cmbPayback.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPayback.FormattingEnabled = True
        Me.cmbPayback.Location = New System.Drawing.Point(84, 188)
        Me.cmbPayback.Name = "cmbPayback"
        Me.cmbPayback.Size = New System.Drawing.Size(121, 21)
        Me.cmbPayback.TabIndex = 7
        '
        'lblPaybackYears
        '
        Me.lblPaybackYears.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPaybackYears.AutoSize = True
        Me.lblPaybackYears.Location = New System.Drawing.Point(257, 192)
        Me.lblPaybackYears.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.lblPaybackYears.Name = "lblPaybackYears"
        Me.lblPaybackYears.Size = New System.Drawing.Size(34, 13)
        Me.lblPaybackYears.TabIndex = 6
        Me.lblPaybackYears.Text = "Years"
        Me.lblPaybackYears.Visible = False
        '
        'txtPaybackYears
        '
        Me.txtPaybackYears.Location = New System.Drawing.Point(297, 188)
        Me.txtPaybackYears.Name = "txtPaybackYears"
        Me.txtPaybackYears.Size = New System.Drawing.Size(121, 20)
        Me.txtPaybackYears.TabIndex = 8
        Me.txtPaybackYears.Visible = False
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(27, 218)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(51, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Comment"
        '
        'txtComment
        '
        Me.tlpRecommendation.SetColumnSpan(Me.txtComment, 4)
        Me.txtComment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtComment.Location = New System.Drawing.Point(84, 214)
        Me.txtComment.Multiline = True
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(375, 65)
        Me.txtComment.TabIndex = 10
        '
        'tlpRecommendation
        '
        Me.tlpRecommendation.ColumnCount = 5
        Me.tlpRecommendation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpRecommendation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpRecommendation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpRecommendation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpRecommendation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpRecommendation.Controls.Add(Me.cmbCategory, 1, 0)
        Me.tlpRecommendation.Controls.Add(Me.lblPaybackYears, 2, 5)
        Me.tlpRecommendation.Controls.Add(Me.txtPaybackYears, 3, 5)
        Me.tlpRecommendation.Controls.Add(Me.Label5, 0, 6)
        Me.tlpRecommendation.Controls.Add(Me.txtComment, 1, 6)
        Me.tlpRecommendation.Controls.Add(Me.Label1, 0, 0)
        Me.tlpRecommendation.Controls.Add(Me.txtCustomText, 1, 2)
        Me.tlpRecommendation.Controls.Add(Me.cmbText, 1, 1)
        Me.tlpRecommendation.Controls.Add(Me.cmbPayback, 1, 5)
        Me.tlpRecommendation.Controls.Add(Me.Label3, 0, 5)
        Me.tlpRecommendation.Controls.Add(Me.Label2, 0, 1)
        Me.tlpRecommendation.Controls.Add(Me.cmbCO2Impact, 1, 4)
        Me.tlpRecommendation.Controls.Add(Me.Label4, 0, 3)
        Me.tlpRecommendation.Controls.Add(Me.lblCO2Impact, 0, 4)
        Me.tlpRecommendation.Controls.Add(Me.cmbEnergyImpact, 1, 3)
        Me.tlpRecommendation.Controls.Add(Me.tlpOKCancel, 3, 7)
        Me.tlpRecommendation.Controls.Add(Me.cmbCO2SavePound, 3, 4)
        Me.tlpRecommendation.Controls.Add(Me.lblCO2SavePound, 2, 4)
        Me.tlpRecommendation.Controls.Add(Me.Label6, 2, 0)
        Me.tlpRecommendation.Controls.Add(Me.txtRecCode, 3, 0)
        Me.tlpRecommendation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpRecommendation.Location = New System.Drawing.Point(0, 0)
        Me.tlpRecommendation.Name = "tlpRecommendation"
        Me.tlpRecommendation.RowCount = 8
        Me.tlpRecommendation.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpRecommendation.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpRecommendation.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpRecommendation.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpRecommendation.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpRecommendation.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpRecommendation.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpRecommendation.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpRecommendation.Size = New System.Drawing.Size(462, 312)
        Me.tlpRecommendation.TabIndex = 11
        '
        'txtCustomText
        '
        Me.tlpRecommendation.SetColumnSpan(Me.txtCustomText, 4)
        Me.txtCustomText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtCustomText.Location = New System.Drawing.Point(84, 57)
        Me.txtCustomText.Multiline = True
        Me.txtCustomText.Name = "txtCustomText"
        Me.txtCustomText.Size = New System.Drawing.Size(375, 65)
        Me.txtCustomText.TabIndex = 5
        '
        'tlpOKCancel
        '
        Me.tlpOKCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpOKCancel.AutoSize = True
        Me.tlpOKCancel.ColumnCount = 2
        Me.tlpRecommendation.SetColumnSpan(Me.tlpOKCancel, 2)
        Me.tlpOKCancel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpOKCancel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpOKCancel.Controls.Add(Me.btnOK, 0, 0)
        Me.tlpOKCancel.Controls.Add(Me.btnCancel, 1, 0)
        Me.tlpOKCancel.Location = New System.Drawing.Point(300, 282)
        Me.tlpOKCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpOKCancel.Name = "tlpOKCancel"
        Me.tlpOKCancel.RowCount = 1
        Me.tlpOKCancel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpOKCancel.Size = New System.Drawing.Size(162, 29)
        Me.tlpOKCancel.TabIndex = 11
        '
        'btnOK
        '
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.Location = New System.Drawing.Point(3, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnOK.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Location = New System.Drawing.Point(84, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cmbCO2SavePound
        '
        Me.cmbCO2SavePound.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCO2SavePound.FormattingEnabled = True
        Me.cmbCO2SavePound.Location = New System.Drawing.Point(297, 155)
        Me.cmbCO2SavePound.Name = "cmbCO2SavePound"
        Me.cmbCO2SavePound.Size = New System.Drawing.Size(121, 21)
        Me.cmbCO2SavePound.TabIndex = 12
        '
        'lblCO2SavePound
        '
        Me.lblCO2SavePound.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCO2SavePound.AutoSize = True
        Me.lblCO2SavePound.Location = New System.Drawing.Point(211, 159)
        Me.lblCO2SavePound.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.lblCO2SavePound.Name = "lblCO2SavePound"
        Me.lblCO2SavePound.Size = New System.Drawing.Size(80, 26)
        Me.lblCO2SavePound.TabIndex = 6
        Me.lblCO2SavePound.Text = "CO2 Reduction" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Cost Efficiency"
        Me.lblCO2SavePound.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(259, 7)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3, 7, 3, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Code"
        '
        'txtRecCode
        '
        Me.txtRecCode.Location = New System.Drawing.Point(297, 3)
        Me.txtRecCode.Name = "txtRecCode"
        Me.txtRecCode.ReadOnly = True
        Me.txtRecCode.Size = New System.Drawing.Size(100, 20)
        Me.txtRecCode.TabIndex = 14
        '
        'frmEditRecommendation
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(462, 312)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpRecommendation)
        Me.Name = "frmEditRecommendation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Recommendation"
        Me.tlpRecommendation.ResumeLayout(False)
        Me.tlpRecommendation.PerformLayout()
        Me.tlpOKCancel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmbCategory As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbText As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents cmbEnergyImpact As ComboBox
    Friend WithEvents lblCO2Impact As Label
    Friend WithEvents cmbCO2Impact As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbPayback As ComboBox
    Friend WithEvents lblPaybackYears As Label
    Friend WithEvents txtPaybackYears As TextBox
    Friend WithEvents tlpRecommendation As TableLayoutPanel
    Friend WithEvents Label5 As Label
    Friend WithEvents txtComment As TextBox
    Friend WithEvents txtCustomText As TextBox
    Friend WithEvents tlpOKCancel As TableLayoutPanel
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents cmbCO2SavePound As ComboBox
    Friend WithEvents lblCO2SavePound As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtRecCode As TextBox
End Class
