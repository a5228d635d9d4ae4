<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGroundTemp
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.radioDB = New System.Windows.Forms.RadioButton()
        Me.radioDBGR = New System.Windows.Forms.RadioButton()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 125)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(118, 40)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Cancel"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(308, 125)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(118, 40)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "OK"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'radioDB
        '
        Me.radioDB.AutoSize = True
        Me.radioDB.Checked = True
        Me.radioDB.Location = New System.Drawing.Point(13, 13)
        Me.radioDB.Name = "radioDB"
        Me.radioDB.Size = New System.Drawing.Size(122, 21)
        Me.radioDB.TabIndex = 2
        Me.radioDB.TabStop = True
        Me.radioDB.Text = "Mean Dry Bulb"
        Me.radioDB.UseVisualStyleBackColor = True
        '
        'radioDBGR
        '
        Me.radioDBGR.AutoSize = True
        Me.radioDBGR.Location = New System.Drawing.Point(12, 50)
        Me.radioDBGR.Name = "radioDBGR"
        Me.radioDBGR.Size = New System.Drawing.Size(351, 21)
        Me.radioDBGR.TabIndex = 3
        Me.radioDBGR.Text = "(Mean Dry Bulb) + (Mean Global Radiation * factor)"
        Me.radioDBGR.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(30, 77)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(97, 22)
        Me.TextBox1.TabIndex = 4
        Me.TextBox1.Text = "0.02"
        '
        'frmGroundTemp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(438, 177)
        Me.ControlBox = False
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.radioDBGR)
        Me.Controls.Add(Me.radioDB)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Name = "frmGroundTemp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Calculate Ground Temperature"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents radioDB As RadioButton
    Friend WithEvents radioDBGR As RadioButton
    Friend WithEvents TextBox1 As TextBox
End Class
