<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImport))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.rbNo = New System.Windows.Forms.RadioButton()
        Me.rbYes = New System.Windows.Forms.RadioButton()
        Me.comboDays = New System.Windows.Forms.ComboBox()
        Me.checkBoxSectionJ = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.radioOneICperZone = New System.Windows.Forms.RadioButton()
        Me.radioNewICs = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.comboZoneGroups = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(184, 307)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'rbNo
        '
        Me.rbNo.AutoSize = True
        Me.rbNo.Checked = True
        Me.rbNo.Location = New System.Drawing.Point(9, 19)
        Me.rbNo.Name = "rbNo"
        Me.rbNo.Size = New System.Drawing.Size(125, 17)
        Me.rbNo.TabIndex = 1
        Me.rbNo.TabStop = True
        Me.rbNo.Text = "Do not import IC data"
        Me.rbNo.UseVisualStyleBackColor = True
        '
        'rbYes
        '
        Me.rbYes.AutoSize = True
        Me.rbYes.Location = New System.Drawing.Point(9, 42)
        Me.rbYes.Name = "rbYes"
        Me.rbYes.Size = New System.Drawing.Size(195, 17)
        Me.rbYes.TabIndex = 2
        Me.rbYes.Text = "Import IC data for selected day type:"
        Me.rbYes.UseVisualStyleBackColor = True
        '
        'comboDays
        '
        Me.comboDays.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.comboDays.FormattingEnabled = True
        Me.comboDays.Location = New System.Drawing.Point(9, 65)
        Me.comboDays.Name = "comboDays"
        Me.comboDays.Size = New System.Drawing.Size(328, 21)
        Me.comboDays.TabIndex = 3
        '
        'checkBoxSectionJ
        '
        Me.checkBoxSectionJ.AutoSize = True
        Me.checkBoxSectionJ.Location = New System.Drawing.Point(12, 277)
        Me.checkBoxSectionJ.Name = "checkBoxSectionJ"
        Me.checkBoxSectionJ.Size = New System.Drawing.Size(175, 17)
        Me.checkBoxSectionJ.TabIndex = 4
        Me.checkBoxSectionJ.Text = "Use this TBD for BCA Section J"
        Me.checkBoxSectionJ.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.comboZoneGroups)
        Me.GroupBox1.Controls.Add(Me.radioOneICperZone)
        Me.GroupBox1.Controls.Add(Me.radioNewICs)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 78)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(345, 105)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'radioOneICperZone
        '
        Me.radioOneICperZone.AutoSize = True
        Me.radioOneICperZone.Checked = True
        Me.radioOneICperZone.Location = New System.Drawing.Point(9, 42)
        Me.radioOneICperZone.Name = "radioOneICperZone"
        Me.radioOneICperZone.Size = New System.Drawing.Size(134, 17)
        Me.radioOneICperZone.TabIndex = 1
        Me.radioOneICperZone.TabStop = True
        Me.radioOneICperZone.Text = "Create one IC per zone"
        Me.radioOneICperZone.UseVisualStyleBackColor = True
        '
        'radioNewICs
        '
        Me.radioNewICs.AutoSize = True
        Me.radioNewICs.Location = New System.Drawing.Point(9, 19)
        Me.radioNewICs.Name = "radioNewICs"
        Me.radioNewICs.Size = New System.Drawing.Size(147, 17)
        Me.radioNewICs.TabIndex = 0
        Me.radioNewICs.Text = "Create new multi-zone ICs"
        Me.radioNewICs.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbNo)
        Me.GroupBox2.Controls.Add(Me.rbYes)
        Me.GroupBox2.Controls.Add(Me.comboDays)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 173)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(345, 98)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.RichTextBox1.Location = New System.Drawing.Point(12, 12)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.Size = New System.Drawing.Size(328, 60)
        Me.RichTextBox1.TabIndex = 7
        Me.RichTextBox1.Text = "This text should not appear"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(265, 307)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'comboZoneGroups
        '
        Me.comboZoneGroups.FormattingEnabled = True
        Me.comboZoneGroups.Location = New System.Drawing.Point(9, 65)
        Me.comboZoneGroups.Name = "comboZoneGroups"
        Me.comboZoneGroups.Size = New System.Drawing.Size(328, 21)
        Me.comboZoneGroups.TabIndex = 2
        '
        'frmImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(352, 342)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.checkBoxSectionJ)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(368, 380)
        Me.MinimumSize = New System.Drawing.Size(368, 380)
        Me.Name = "frmImport"
        Me.Text = "Import Internal Conditions"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnOK As Button
    Friend WithEvents rbNo As RadioButton
    Friend WithEvents rbYes As RadioButton
    Friend WithEvents comboDays As ComboBox
    Friend WithEvents checkBoxSectionJ As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents radioOneICperZone As RadioButton
    Friend WithEvents radioNewICs As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents btnCancel As Button
    Friend WithEvents comboZoneGroups As ComboBox
End Class
