<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dlgProgress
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
        Me.pbProgress = New System.Windows.Forms.ProgressBar()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.tlpProgress = New System.Windows.Forms.TableLayoutPanel()
        Me.btnAbort = New System.Windows.Forms.Button()
        Me.tlpProgress.SuspendLayout()
        Me.SuspendLayout()
        '
        'pbProgress
        '
        Me.pbProgress.Dock = System.Windows.Forms.DockStyle.Top
        Me.pbProgress.Location = New System.Drawing.Point(10, 10)
        Me.pbProgress.Margin = New System.Windows.Forms.Padding(10)
        Me.pbProgress.Name = "pbProgress"
        Me.pbProgress.Size = New System.Drawing.Size(415, 20)
        Me.pbProgress.Step = 1
        Me.pbProgress.TabIndex = 0
        '
        'lblMessage
        '
        Me.lblMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Location = New System.Drawing.Point(10, 50)
        Me.lblMessage.Margin = New System.Windows.Forms.Padding(10)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(415, 46)
        Me.lblMessage.TabIndex = 1
        Me.lblMessage.Text = "..."
        '
        'tlpProgress
        '
        Me.tlpProgress.ColumnCount = 1
        Me.tlpProgress.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpProgress.Controls.Add(Me.pbProgress, 0, 0)
        Me.tlpProgress.Controls.Add(Me.lblMessage, 0, 1)
        Me.tlpProgress.Controls.Add(Me.btnAbort, 0, 2)
        Me.tlpProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpProgress.Location = New System.Drawing.Point(0, 0)
        Me.tlpProgress.Name = "tlpProgress"
        Me.tlpProgress.RowCount = 3
        Me.tlpProgress.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProgress.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpProgress.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProgress.Size = New System.Drawing.Size(435, 149)
        Me.tlpProgress.TabIndex = 2
        '
        'btnAbort
        '
        Me.btnAbort.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnAbort.Location = New System.Drawing.Point(180, 116)
        Me.btnAbort.Margin = New System.Windows.Forms.Padding(10)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(75, 23)
        Me.btnAbort.TabIndex = 2
        Me.btnAbort.Text = "Abort"
        Me.btnAbort.UseVisualStyleBackColor = True
        '
        'dlgProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(435, 149)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgProgress"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Progress"
        Me.tlpProgress.ResumeLayout(False)
        Me.tlpProgress.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pbProgress As ProgressBar
    Friend WithEvents lblMessage As Label
    Friend WithEvents tlpProgress As TableLayoutPanel
    Friend WithEvents btnAbort As Button
End Class
