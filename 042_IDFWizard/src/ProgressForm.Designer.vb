<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProgressForm))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.formProgStatus1 = New System.Windows.Forms.Label()
        Me.formProgStatus2 = New System.Windows.Forms.Label()
        Me.ProgBarMain = New System.Windows.Forms.ProgressBar()
        Me.ProgBarStage = New System.Windows.Forms.ProgressBar()
        Me.ProgBarStep = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(293, 235)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(115, 34)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Cancel"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'formProgStatus1
        '
        Me.formProgStatus1.AutoSize = True
        Me.formProgStatus1.Location = New System.Drawing.Point(12, 63)
        Me.formProgStatus1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.formProgStatus1.Name = "formProgStatus1"
        Me.formProgStatus1.Size = New System.Drawing.Size(43, 17)
        Me.formProgStatus1.TabIndex = 1
        Me.formProgStatus1.Text = "stage"
        '
        'formProgStatus2
        '
        Me.formProgStatus2.AutoSize = True
        Me.formProgStatus2.Location = New System.Drawing.Point(12, 143)
        Me.formProgStatus2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.formProgStatus2.Name = "formProgStatus2"
        Me.formProgStatus2.Size = New System.Drawing.Size(35, 17)
        Me.formProgStatus2.TabIndex = 2
        Me.formProgStatus2.Text = "step"
        '
        'ProgBarMain
        '
        Me.ProgBarMain.Location = New System.Drawing.Point(16, 15)
        Me.ProgBarMain.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ProgBarMain.Name = "ProgBarMain"
        Me.ProgBarMain.Size = New System.Drawing.Size(392, 32)
        Me.ProgBarMain.TabIndex = 5
        '
        'ProgBarStage
        '
        Me.ProgBarStage.Location = New System.Drawing.Point(16, 95)
        Me.ProgBarStage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ProgBarStage.Name = "ProgBarStage"
        Me.ProgBarStage.Size = New System.Drawing.Size(392, 32)
        Me.ProgBarStage.TabIndex = 6
        '
        'ProgBarStep
        '
        Me.ProgBarStep.Location = New System.Drawing.Point(16, 175)
        Me.ProgBarStep.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ProgBarStep.Name = "ProgBarStep"
        Me.ProgBarStep.Size = New System.Drawing.Size(392, 32)
        Me.ProgBarStep.TabIndex = 3
        '
        'ProgressForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 284)
        Me.Controls.Add(Me.ProgBarStage)
        Me.Controls.Add(Me.ProgBarMain)
        Me.Controls.Add(Me.ProgBarStep)
        Me.Controls.Add(Me.formProgStatus2)
        Me.Controls.Add(Me.formProgStatus1)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "ProgressForm"
        Me.Text = "IDF Import in Progress"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents formProgStatus1 As Label
    Friend WithEvents formProgStatus2 As Label
    Friend WithEvents ProgBarMain As ProgressBar
    Friend WithEvents ProgBarStage As ProgressBar
    Friend WithEvents ProgBarStep As ProgressBar
End Class
