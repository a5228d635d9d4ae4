<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEvolveTBDDlg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEvolveTBDDlg))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblText = New System.Windows.Forms.Label()
        Me.txtDatabasePathTIC = New System.Windows.Forms.TextBox()
        Me.btnTicBrowse = New System.Windows.Forms.Button()
        Me.btnGALDAVIABrowse = New System.Windows.Forms.Button()
        Me.txtDatabasePathGALDAVIA = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblWeather = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(441, 321)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(138, 42)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(590, 321)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(138, 42)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblText
        '
        Me.lblText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblText.Location = New System.Drawing.Point(22, 16)
        Me.lblText.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(705, 117)
        Me.lblText.TabIndex = 2
        Me.lblText.Text = resources.GetString("lblText.Text")
        '
        'txtDatabasePathTIC
        '
        Me.txtDatabasePathTIC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDatabasePathTIC.Location = New System.Drawing.Point(22, 184)
        Me.txtDatabasePathTIC.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtDatabasePathTIC.Name = "txtDatabasePathTIC"
        Me.txtDatabasePathTIC.ReadOnly = True
        Me.txtDatabasePathTIC.Size = New System.Drawing.Size(635, 29)
        Me.txtDatabasePathTIC.TabIndex = 3
        '
        'btnTicBrowse
        '
        Me.btnTicBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTicBrowse.Location = New System.Drawing.Point(671, 178)
        Me.btnTicBrowse.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.btnTicBrowse.Name = "btnTicBrowse"
        Me.btnTicBrowse.Size = New System.Drawing.Size(56, 42)
        Me.btnTicBrowse.TabIndex = 4
        Me.btnTicBrowse.Text = "..."
        Me.btnTicBrowse.UseVisualStyleBackColor = True
        '
        'btnGALDAVIABrowse
        '
        Me.btnGALDAVIABrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGALDAVIABrowse.Location = New System.Drawing.Point(671, 258)
        Me.btnGALDAVIABrowse.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.btnGALDAVIABrowse.Name = "btnGALDAVIABrowse"
        Me.btnGALDAVIABrowse.Size = New System.Drawing.Size(56, 42)
        Me.btnGALDAVIABrowse.TabIndex = 6
        Me.btnGALDAVIABrowse.Text = "..."
        Me.btnGALDAVIABrowse.UseVisualStyleBackColor = True
        '
        'txtDatabasePathGALDAVIA
        '
        Me.txtDatabasePathGALDAVIA.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDatabasePathGALDAVIA.Location = New System.Drawing.Point(22, 264)
        Me.txtDatabasePathGALDAVIA.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.txtDatabasePathGALDAVIA.Name = "txtDatabasePathGALDAVIA"
        Me.txtDatabasePathGALDAVIA.ReadOnly = True
        Me.txtDatabasePathGALDAVIA.Size = New System.Drawing.Size(635, 29)
        Me.txtDatabasePathGALDAVIA.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 148)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(477, 25)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "NCM Internal Condition 6.1.b (Part L 2021) Database:"
        '
        'lblWeather
        '
        Me.lblWeather.AutoSize = True
        Me.lblWeather.Location = New System.Drawing.Point(22, 232)
        Me.lblWeather.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblWeather.Name = "lblWeather"
        Me.lblWeather.Size = New System.Drawing.Size(340, 25)
        Me.lblWeather.TabIndex = 8
        Me.lblWeather.Text = "CIBSE 2016 TRY Weather Database:"
        '
        'frmEvolveTBDDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(741, 356)
        Me.Controls.Add(Me.lblWeather)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnGALDAVIABrowse)
        Me.Controls.Add(Me.txtDatabasePathGALDAVIA)
        Me.Controls.Add(Me.btnTicBrowse)
        Me.Controls.Add(Me.txtDatabasePathTIC)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(6, 6, 6, 6)
        Me.MaximumSize = New System.Drawing.Size(765, 420)
        Me.MinimumSize = New System.Drawing.Size(765, 420)
        Me.Name = "frmEvolveTBDDlg"
        Me.Text = "Update TBD Internal Conditions & Weather"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents txtDatabasePathTIC As System.Windows.Forms.TextBox
    Friend WithEvents btnTicBrowse As System.Windows.Forms.Button
    Friend WithEvents btnGALDAVIABrowse As System.Windows.Forms.Button
    Friend WithEvents txtDatabasePathGALDAVIA As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblWeather As System.Windows.Forms.Label

End Class
