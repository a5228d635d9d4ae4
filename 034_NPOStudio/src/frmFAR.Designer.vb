<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFAR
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
        Me.radbutPropBase = New System.Windows.Forms.RadioButton
        Me.radbutBaseProp = New System.Windows.Forms.RadioButton
        Me.comboBaseline = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.tbNote = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'radbutPropBase
        '
        Me.radbutPropBase.AutoSize = True
        Me.radbutPropBase.Location = New System.Drawing.Point(12, 12)
        Me.radbutPropBase.Name = "radbutPropBase"
        Me.radbutPropBase.Size = New System.Drawing.Size(190, 17)
        Me.radbutPropBase.TabIndex = 0
        Me.radbutPropBase.TabStop = True
        Me.radbutPropBase.Text = "From Proposed building to Baseline"
        Me.radbutPropBase.UseVisualStyleBackColor = True
        '
        'radbutBaseProp
        '
        Me.radbutBaseProp.AutoSize = True
        Me.radbutBaseProp.Location = New System.Drawing.Point(12, 35)
        Me.radbutBaseProp.Name = "radbutBaseProp"
        Me.radbutBaseProp.Size = New System.Drawing.Size(190, 17)
        Me.radbutBaseProp.TabIndex = 1
        Me.radbutBaseProp.TabStop = True
        Me.radbutBaseProp.Text = "From Baseline building to Proposed"
        Me.radbutBaseProp.UseVisualStyleBackColor = True
        '
        'comboBaseline
        '
        Me.comboBaseline.FormattingEnabled = True
        Me.comboBaseline.Location = New System.Drawing.Point(55, 58)
        Me.comboBaseline.Name = "comboBaseline"
        Me.comboBaseline.Size = New System.Drawing.Size(147, 21)
        Me.comboBaseline.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(197, 127)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Apply"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'tbNote
        '
        Me.tbNote.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tbNote.Location = New System.Drawing.Point(13, 86)
        Me.tbNote.Multiline = True
        Me.tbNote.Name = "tbNote"
        Me.tbNote.ReadOnly = True
        Me.tbNote.Size = New System.Drawing.Size(259, 35)
        Me.tbNote.TabIndex = 4
        Me.tbNote.Text = "Note that fresh air rate sizing must be completed before using this tool."
        '
        'frmFAR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 162)
        Me.Controls.Add(Me.tbNote)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.comboBaseline)
        Me.Controls.Add(Me.radbutBaseProp)
        Me.Controls.Add(Me.radbutPropBase)
        Me.MaximumSize = New System.Drawing.Size(300, 200)
        Me.MinimumSize = New System.Drawing.Size(300, 200)
        Me.Name = "frmFAR"
        Me.ShowIcon = False
        Me.Text = "Copy Fresh Air Rates"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents radbutPropBase As System.Windows.Forms.RadioButton
    Friend WithEvents radbutBaseProp As System.Windows.Forms.RadioButton
    Friend WithEvents comboBaseline As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents tbNote As System.Windows.Forms.TextBox
End Class
