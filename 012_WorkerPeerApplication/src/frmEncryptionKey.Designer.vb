<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEncryptionKey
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEncryptionKey))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblSecKeyOnUsrAccIs = New System.Windows.Forms.Label()
        Me.tbxKey = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(243, 62)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblSecKeyOnUsrAccIs
        '
        Me.lblSecKeyOnUsrAccIs.AutoSize = True
        Me.lblSecKeyOnUsrAccIs.Location = New System.Drawing.Point(12, 9)
        Me.lblSecKeyOnUsrAccIs.Name = "lblSecKeyOnUsrAccIs"
        Me.lblSecKeyOnUsrAccIs.Size = New System.Drawing.Size(197, 13)
        Me.lblSecKeyOnUsrAccIs.TabIndex = 1
        Me.lblSecKeyOnUsrAccIs.Text = "The security key on this user account is:"
        '
        'tbxKey
        '
        Me.tbxKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbxKey.Font = New System.Drawing.Font("Courier New", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbxKey.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.tbxKey.Location = New System.Drawing.Point(12, 25)
        Me.tbxKey.Name = "tbxKey"
        Me.tbxKey.Size = New System.Drawing.Size(306, 30)
        Me.tbxKey.TabIndex = 2
        Me.tbxKey.Text = "asdfasdf"
        Me.tbxKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'frmEncryptionKey
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(330, 97)
        Me.Controls.Add(Me.tbxKey)
        Me.Controls.Add(Me.lblSecKeyOnUsrAccIs)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(16, 119)
        Me.Name = "frmEncryptionKey"
        Me.Text = "Tas Worker Security Key"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblSecKeyOnUsrAccIs As System.Windows.Forms.Label
    Friend WithEvents tbxKey As System.Windows.Forms.TextBox
End Class
