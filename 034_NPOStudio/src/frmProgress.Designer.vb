<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgress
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
        Me.lbl = New System.Windows.Forms.Label()
        Me.prgBar = New System.Windows.Forms.ProgressBar()
        Me.tlpProg = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.baselineSysThread = New System.ComponentModel.BackgroundWorker()
        Me.tlpProg.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl
        '
        Me.lbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl.AutoSize = True
        Me.lbl.Location = New System.Drawing.Point(30, 50)
        Me.lbl.Margin = New System.Windows.Forms.Padding(30, 0, 30, 10)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(80, 13)
        Me.lbl.TabIndex = 0
        Me.lbl.Text = "[info goes here]"
        '
        'prgBar
        '
        Me.prgBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgBar.Location = New System.Drawing.Point(30, 76)
        Me.prgBar.Margin = New System.Windows.Forms.Padding(30, 3, 30, 3)
        Me.prgBar.Name = "prgBar"
        Me.prgBar.Size = New System.Drawing.Size(441, 17)
        Me.prgBar.TabIndex = 1
        '
        'tlpProg
        '
        Me.tlpProg.ColumnCount = 1
        Me.tlpProg.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpProg.Controls.Add(Me.prgBar, 0, 1)
        Me.tlpProg.Controls.Add(Me.lbl, 0, 0)
        Me.tlpProg.Controls.Add(Me.btnCancel, 0, 2)
        Me.tlpProg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpProg.Location = New System.Drawing.Point(0, 0)
        Me.tlpProg.Name = "tlpProg"
        Me.tlpProg.RowCount = 3
        Me.tlpProg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpProg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpProg.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.tlpProg.Size = New System.Drawing.Size(501, 221)
        Me.tlpProg.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnCancel.Location = New System.Drawing.Point(396, 172)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(30, 3, 30, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'baselineSysThread
        '
        Me.baselineSysThread.WorkerReportsProgress = True
        Me.baselineSysThread.WorkerSupportsCancellation = True
        '
        'frmProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(501, 221)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpProg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProgress"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Performing Task..."
        Me.tlpProg.ResumeLayout(False)
        Me.tlpProg.PerformLayout()
        Me.ResumeLayout(False)

    End Sub


    Friend WithEvents lbl As Label
    Friend WithEvents prgBar As ProgressBar
    Friend WithEvents tlpProg As TableLayoutPanel
    Friend WithEvents btnCancel As Button
    Friend WithEvents baselineSysThread As System.ComponentModel.BackgroundWorker
End Class
