<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataRecovery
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtbxWorkingDirectory = New System.Windows.Forms.TextBox()
        Me.txtbxSourceT3D = New System.Windows.Forms.TextBox()
        Me.btnGetResults = New System.Windows.Forms.Button()
        Me.btnValidate = New System.Windows.Forms.Button()
        Me.btnResend = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.pbar = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Working Directory: "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Source T3D: "
        '
        'txtbxWorkingDirectory
        '
        Me.txtbxWorkingDirectory.Location = New System.Drawing.Point(116, 6)
        Me.txtbxWorkingDirectory.Name = "txtbxWorkingDirectory"
        Me.txtbxWorkingDirectory.Size = New System.Drawing.Size(478, 20)
        Me.txtbxWorkingDirectory.TabIndex = 1
        Me.txtbxWorkingDirectory.Text = "P:\Jane Doe\CBDM\Distributed\1large"
        '
        'txtbxSourceT3D
        '
        Me.txtbxSourceT3D.Location = New System.Drawing.Point(116, 24)
        Me.txtbxSourceT3D.Name = "txtbxSourceT3D"
        Me.txtbxSourceT3D.Size = New System.Drawing.Size(478, 20)
        Me.txtbxSourceT3D.TabIndex = 1
        Me.txtbxSourceT3D.Text = "P:\Jane Doe\CBDM\Distributed\1large.t3d"
        '
        'btnGetResults
        '
        Me.btnGetResults.Location = New System.Drawing.Point(505, 75)
        Me.btnGetResults.Name = "btnGetResults"
        Me.btnGetResults.Size = New System.Drawing.Size(94, 23)
        Me.btnGetResults.TabIndex = 2
        Me.btnGetResults.Text = "Extract Results"
        Me.btnGetResults.UseVisualStyleBackColor = True
        '
        'btnValidate
        '
        Me.btnValidate.Location = New System.Drawing.Point(305, 75)
        Me.btnValidate.Name = "btnValidate"
        Me.btnValidate.Size = New System.Drawing.Size(94, 23)
        Me.btnValidate.TabIndex = 2
        Me.btnValidate.Text = "Validate Data"
        Me.btnValidate.UseVisualStyleBackColor = True
        '
        'btnResend
        '
        Me.btnResend.Location = New System.Drawing.Point(405, 75)
        Me.btnResend.Name = "btnResend"
        Me.btnResend.Size = New System.Drawing.Size(94, 23)
        Me.btnResend.TabIndex = 2
        Me.btnResend.Text = "Resend Invalid"
        Me.btnResend.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Status: "
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(61, 56)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(182, 13)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "Double click in text box to get started"
        '
        'pbar
        '
        Me.pbar.Location = New System.Drawing.Point(15, 75)
        Me.pbar.Name = "pbar"
        Me.pbar.Size = New System.Drawing.Size(228, 23)
        Me.pbar.TabIndex = 3
        '
        'frmDataRecovery
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(611, 110)
        Me.Controls.Add(Me.pbar)
        Me.Controls.Add(Me.btnResend)
        Me.Controls.Add(Me.btnValidate)
        Me.Controls.Add(Me.btnGetResults)
        Me.Controls.Add(Me.txtbxSourceT3D)
        Me.Controls.Add(Me.txtbxWorkingDirectory)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "frmDataRecovery"
        Me.Text = "Data Recovery"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtbxWorkingDirectory As System.Windows.Forms.TextBox
    Friend WithEvents txtbxSourceT3D As System.Windows.Forms.TextBox
    Friend WithEvents btnGetResults As System.Windows.Forms.Button
    Friend WithEvents btnValidate As System.Windows.Forms.Button
    Friend WithEvents btnResend As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents pbar As System.Windows.Forms.ProgressBar
End Class
