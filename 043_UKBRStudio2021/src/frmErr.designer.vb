<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmErr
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmErr))
        Me.txtDetails = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblCauseDesc = New System.Windows.Forms.Label()
        Me.lblSolDesc = New System.Windows.Forms.Label()
        Me.lblDetails = New System.Windows.Forms.Label()
        Me.tlpError = New System.Windows.Forms.TableLayoutPanel()
        Me.lblError = New System.Windows.Forms.Label()
        Me.lblErrorDesc = New System.Windows.Forms.Label()
        Me.btnDetails = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tlpError.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDetails
        '
        Me.txtDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDetails.AutoSize = True
        Me.txtDetails.Location = New System.Drawing.Point(109, 143)
        Me.txtDetails.Margin = New System.Windows.Forms.Padding(9)
        Me.txtDetails.Name = "txtDetails"
        Me.txtDetails.Size = New System.Drawing.Size(539, 24)
        Me.txtDetails.TabIndex = 7
        Me.txtDetails.Text = "[details]"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 59)
        Me.Label2.Margin = New System.Windows.Forms.Padding(9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Causes"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 101)
        Me.Label3.Margin = New System.Windows.Forms.Padding(9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 24)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Solution"
        '
        'lblCauseDesc
        '
        Me.lblCauseDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCauseDesc.AutoSize = True
        Me.lblCauseDesc.BackColor = System.Drawing.SystemColors.Control
        Me.lblCauseDesc.Location = New System.Drawing.Point(109, 59)
        Me.lblCauseDesc.Margin = New System.Windows.Forms.Padding(9)
        Me.lblCauseDesc.Name = "lblCauseDesc"
        Me.lblCauseDesc.Size = New System.Drawing.Size(539, 24)
        Me.lblCauseDesc.TabIndex = 4
        Me.lblCauseDesc.Text = "[cause]"
        '
        'lblSolDesc
        '
        Me.lblSolDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSolDesc.AutoSize = True
        Me.lblSolDesc.Location = New System.Drawing.Point(109, 101)
        Me.lblSolDesc.Margin = New System.Windows.Forms.Padding(9)
        Me.lblSolDesc.Name = "lblSolDesc"
        Me.lblSolDesc.Size = New System.Drawing.Size(539, 24)
        Me.lblSolDesc.TabIndex = 5
        Me.lblSolDesc.Text = "[solution]"
        '
        'lblDetails
        '
        Me.lblDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDetails.AutoSize = True
        Me.lblDetails.Location = New System.Drawing.Point(26, 143)
        Me.lblDetails.Margin = New System.Windows.Forms.Padding(9)
        Me.lblDetails.Name = "lblDetails"
        Me.lblDetails.Size = New System.Drawing.Size(65, 24)
        Me.lblDetails.TabIndex = 6
        Me.lblDetails.Text = "Details"
        '
        'tlpError
        '
        Me.tlpError.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpError.AutoSize = True
        Me.tlpError.ColumnCount = 2
        Me.tlpError.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpError.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpError.Controls.Add(Me.lblError, 0, 0)
        Me.tlpError.Controls.Add(Me.lblErrorDesc, 1, 0)
        Me.tlpError.Controls.Add(Me.Label2, 0, 1)
        Me.tlpError.Controls.Add(Me.lblCauseDesc, 1, 1)
        Me.tlpError.Controls.Add(Me.Label3, 0, 2)
        Me.tlpError.Controls.Add(Me.lblSolDesc, 1, 2)
        Me.tlpError.Controls.Add(Me.lblDetails, 0, 3)
        Me.tlpError.Controls.Add(Me.txtDetails, 1, 3)
        Me.tlpError.Controls.Add(Me.btnDetails, 0, 5)
        Me.tlpError.Controls.Add(Me.btnOK, 1, 5)
        Me.tlpError.Location = New System.Drawing.Point(15, 15)
        Me.tlpError.Margin = New System.Windows.Forms.Padding(6)
        Me.tlpError.Name = "tlpError"
        Me.tlpError.RowCount = 6
        Me.tlpError.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpError.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpError.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpError.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.tlpError.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpError.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.tlpError.Size = New System.Drawing.Size(657, 361)
        Me.tlpError.TabIndex = 1
        '
        'lblError
        '
        Me.lblError.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblError.AutoSize = True
        Me.lblError.Location = New System.Drawing.Point(39, 9)
        Me.lblError.Margin = New System.Windows.Forms.Padding(9)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(52, 24)
        Me.lblError.TabIndex = 3
        Me.lblError.Text = "Error"
        '
        'lblErrorDesc
        '
        Me.lblErrorDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblErrorDesc.Location = New System.Drawing.Point(109, 9)
        Me.lblErrorDesc.Margin = New System.Windows.Forms.Padding(9)
        Me.lblErrorDesc.Name = "lblErrorDesc"
        Me.lblErrorDesc.Size = New System.Drawing.Size(539, 32)
        Me.lblErrorDesc.TabIndex = 4
        Me.lblErrorDesc.Text = "[error]"
        '
        'btnDetails
        '
        Me.btnDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDetails.Location = New System.Drawing.Point(6, 313)
        Me.btnDetails.Margin = New System.Windows.Forms.Padding(6)
        Me.btnDetails.Name = "btnDetails"
        Me.btnDetails.Size = New System.Drawing.Size(88, 42)
        Me.btnDetails.TabIndex = 5
        Me.btnDetails.Text = "Details"
        Me.btnDetails.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(513, 313)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(138, 42)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmErr
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(687, 391)
        Me.Controls.Add(Me.tlpError)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(6)
        Me.MinimizeBox = False
        Me.Name = "frmErr"
        Me.ShowInTaskbar = False
        Me.Text = "Error"
        Me.TopMost = True
        Me.tlpError.ResumeLayout(False)
        Me.tlpError.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblCauseDesc As Label
    Friend WithEvents lblSolDesc As Label
    Friend WithEvents tlpError As TableLayoutPanel
    Friend WithEvents lblDetails As Label
    Friend WithEvents txtDetails As Label
    Friend WithEvents btnOK As Button
    Friend WithEvents btnDetails As Button
    Friend WithEvents lblErrorDesc As Label
    Friend WithEvents lblError As Label
End Class
