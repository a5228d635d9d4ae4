<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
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
        Me.grpCalc = New System.Windows.Forms.GroupBox()
        Me.cmbPump = New System.Windows.Forms.ComboBox()
        Me.cmbFan = New System.Windows.Forms.ComboBox()
        Me.lblPump = New System.Windows.Forms.Label()
        Me.lblFan = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpCalc.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpCalc
        '
        Me.grpCalc.Controls.Add(Me.cmbPump)
        Me.grpCalc.Controls.Add(Me.cmbFan)
        Me.grpCalc.Controls.Add(Me.lblPump)
        Me.grpCalc.Controls.Add(Me.lblFan)
        Me.grpCalc.Location = New System.Drawing.Point(12, 12)
        Me.grpCalc.Name = "grpCalc"
        Me.grpCalc.Size = New System.Drawing.Size(274, 112)
        Me.grpCalc.TabIndex = 0
        Me.grpCalc.TabStop = False
        Me.grpCalc.Text = "Calculation Methods"
        '
        'cmbPump
        '
        Me.cmbPump.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPump.Enabled = False
        Me.cmbPump.FormattingEnabled = True
        Me.cmbPump.Items.AddRange(New Object() {"DSM", "SBEM"})
        Me.cmbPump.Location = New System.Drawing.Point(98, 68)
        Me.cmbPump.Name = "cmbPump"
        Me.cmbPump.Size = New System.Drawing.Size(121, 21)
        Me.cmbPump.TabIndex = 3
        '
        'cmbFan
        '
        Me.cmbFan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFan.FormattingEnabled = True
        Me.cmbFan.Items.AddRange(New Object() {"DSM", "SBEM"})
        Me.cmbFan.Location = New System.Drawing.Point(98, 27)
        Me.cmbFan.Name = "cmbFan"
        Me.cmbFan.Size = New System.Drawing.Size(121, 21)
        Me.cmbFan.TabIndex = 2
        '
        'lblPump
        '
        Me.lblPump.AutoSize = True
        Me.lblPump.Location = New System.Drawing.Point(35, 71)
        Me.lblPump.Name = "lblPump"
        Me.lblPump.Size = New System.Drawing.Size(39, 13)
        Me.lblPump.TabIndex = 1
        Me.lblPump.Text = "Pumps"
        '
        'lblFan
        '
        Me.lblFan.AutoSize = True
        Me.lblFan.Location = New System.Drawing.Point(35, 30)
        Me.lblFan.Name = "lblFan"
        Me.lblFan.Size = New System.Drawing.Size(30, 13)
        Me.lblFan.TabIndex = 0
        Me.lblFan.Text = "Fans"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(211, 132)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(130, 132)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(299, 166)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpCalc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Options"
        Me.TopMost = True
        Me.grpCalc.ResumeLayout(False)
        Me.grpCalc.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpCalc As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cmbPump As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFan As System.Windows.Forms.ComboBox
    Friend WithEvents lblPump As System.Windows.Forms.Label
    Friend WithEvents lblFan As System.Windows.Forms.Label
End Class
