<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPdfExport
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
        Me.tlpExp = New System.Windows.Forms.TableLayoutPanel()
        Me.prog = New System.Windows.Forms.ProgressBar()
        Me.lblCurrent = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tlpExp.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpExp
        '
        Me.tlpExp.ColumnCount = 1
        Me.tlpExp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpExp.Controls.Add(Me.prog, 0, 1)
        Me.tlpExp.Controls.Add(Me.lblCurrent, 0, 0)
        Me.tlpExp.Controls.Add(Me.btnCancel, 0, 2)
        Me.tlpExp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpExp.Location = New System.Drawing.Point(0, 0)
        Me.tlpExp.Name = "tlpExp"
        Me.tlpExp.RowCount = 3
        Me.tlpExp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpExp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpExp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.tlpExp.Size = New System.Drawing.Size(520, 193)
        Me.tlpExp.TabIndex = 0
        '
        'prog
        '
        Me.prog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.prog.Location = New System.Drawing.Point(30, 97)
        Me.prog.Margin = New System.Windows.Forms.Padding(30, 20, 30, 40)
        Me.prog.Name = "prog"
        Me.prog.Size = New System.Drawing.Size(460, 17)
        Me.prog.TabIndex = 0
        '
        'lblCurrent
        '
        Me.lblCurrent.AutoSize = True
        Me.lblCurrent.Location = New System.Drawing.Point(30, 40)
        Me.lblCurrent.Margin = New System.Windows.Forms.Padding(30, 40, 30, 20)
        Me.lblCurrent.Name = "lblCurrent"
        Me.lblCurrent.Size = New System.Drawing.Size(61, 13)
        Me.lblCurrent.TabIndex = 1
        Me.lblCurrent.Text = "Preparing..."
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(415, 157)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(3, 3, 30, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmPdfExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 193)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpExp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmPdfExport"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Exporting Reports..."
        Me.TopMost = True
        Me.tlpExp.ResumeLayout(False)
        Me.tlpExp.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlpExp As TableLayoutPanel
    Friend WithEvents prog As ProgressBar
    Friend WithEvents lblCurrent As Label
    Friend WithEvents btnCancel As Button
End Class
