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
        Me.tlpError = New System.Windows.Forms.TableLayoutPanel()
        Me.lblError = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblErrorDesc = New System.Windows.Forms.Label()
        Me.lblCauseDesc = New System.Windows.Forms.Label()
        Me.lblSolDesc = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.tlpError.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpError
        '
        Me.tlpError.ColumnCount = 2
        Me.tlpError.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpError.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpError.Controls.Add(Me.lblError, 0, 0)
        Me.tlpError.Controls.Add(Me.Label2, 0, 1)
        Me.tlpError.Controls.Add(Me.Label3, 0, 2)
        Me.tlpError.Controls.Add(Me.lblErrorDesc, 1, 0)
        Me.tlpError.Controls.Add(Me.lblCauseDesc, 1, 1)
        Me.tlpError.Controls.Add(Me.lblSolDesc, 1, 2)
        Me.tlpError.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpError.Location = New System.Drawing.Point(3, 3)
        Me.tlpError.Name = "tlpError"
        Me.tlpError.RowCount = 3
        Me.tlpError.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpError.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpError.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpError.Size = New System.Drawing.Size(446, 224)
        Me.tlpError.TabIndex = 0
        '
        'lblError
        '
        Me.lblError.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblError.AutoSize = True
        Me.lblError.Location = New System.Drawing.Point(21, 5)
        Me.lblError.Margin = New System.Windows.Forms.Padding(5)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(29, 13)
        Me.lblError.TabIndex = 0
        Me.lblError.Text = "Error"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 28)
        Me.Label2.Margin = New System.Windows.Forms.Padding(5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Causes"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 51)
        Me.Label3.Margin = New System.Windows.Forms.Padding(5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Solution"
        '
        'lblErrorDesc
        '
        Me.lblErrorDesc.AutoSize = True
        Me.lblErrorDesc.Location = New System.Drawing.Point(60, 5)
        Me.lblErrorDesc.Margin = New System.Windows.Forms.Padding(5)
        Me.lblErrorDesc.Name = "lblErrorDesc"
        Me.lblErrorDesc.Size = New System.Drawing.Size(34, 13)
        Me.lblErrorDesc.TabIndex = 3
        Me.lblErrorDesc.Text = "[error]"
        '
        'lblCauseDesc
        '
        Me.lblCauseDesc.AutoSize = True
        Me.lblCauseDesc.Location = New System.Drawing.Point(60, 28)
        Me.lblCauseDesc.Margin = New System.Windows.Forms.Padding(5)
        Me.lblCauseDesc.Name = "lblCauseDesc"
        Me.lblCauseDesc.Size = New System.Drawing.Size(42, 13)
        Me.lblCauseDesc.TabIndex = 4
        Me.lblCauseDesc.Text = "[cause]"
        '
        'lblSolDesc
        '
        Me.lblSolDesc.AutoSize = True
        Me.lblSolDesc.Location = New System.Drawing.Point(60, 51)
        Me.lblSolDesc.Margin = New System.Windows.Forms.Padding(5)
        Me.lblSolDesc.Name = "lblSolDesc"
        Me.lblSolDesc.Size = New System.Drawing.Size(49, 13)
        Me.lblSolDesc.TabIndex = 5
        Me.lblSolDesc.Text = "[solution]"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.tlpError, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnOK, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(452, 259)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(374, 233)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmError
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(452, 259)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmError"
        Me.ShowInTaskbar = False
        Me.Text = "Error"
        Me.TopMost = True
        Me.tlpError.ResumeLayout(False)
        Me.tlpError.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlpError As TableLayoutPanel
    Friend WithEvents lblError As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblErrorDesc As Label
    Friend WithEvents lblCauseDesc As Label
    Friend WithEvents lblSolDesc As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents btnOK As Button
End Class
