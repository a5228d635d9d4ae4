<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlGenerate
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlGenerate))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.progBar = New System.Windows.Forms.ProgressBar()
        Me.progLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RadioButtonDetBr = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSumBr = New System.Windows.Forms.RadioButton()
        Me.chbxExtra = New System.Windows.Forms.CheckBox()
        Me.chbxWireframe = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxJPADesigner = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDesignSAP = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNHER = New System.Windows.Forms.CheckBox()
        Me.cbBEZERO = New System.Windows.Forms.CheckBox()
        Me.lblZeroBE = New System.Windows.Forms.Label()
        Me.CheckBoxCreateZoneGroups = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Button1.BackgroundImage = CType(resources.GetObject("Button1.BackgroundImage"), System.Drawing.Image)
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(35, 169)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(53, 49)
        Me.Button1.TabIndex = 0
        Me.Button1.UseVisualStyleBackColor = False
        '
        'progBar
        '
        Me.progBar.Location = New System.Drawing.Point(35, 279)
        Me.progBar.Margin = New System.Windows.Forms.Padding(4)
        Me.progBar.Name = "progBar"
        Me.progBar.Size = New System.Drawing.Size(551, 28)
        Me.progBar.TabIndex = 2
        '
        'progLabel
        '
        Me.progLabel.AutoSize = True
        Me.progLabel.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.progLabel.Location = New System.Drawing.Point(31, 249)
        Me.progLabel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.progLabel.Name = "progLabel"
        Me.progLabel.Size = New System.Drawing.Size(103, 17)
        Me.progLabel.TabIndex = 3
        Me.progLabel.Text = "Waiting to start"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(96, 181)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(207, 25)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Output SAP Geometry"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RadioButtonDetBr
        '
        Me.RadioButtonDetBr.AutoSize = True
        Me.RadioButtonDetBr.Location = New System.Drawing.Point(15, 52)
        Me.RadioButtonDetBr.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButtonDetBr.Name = "RadioButtonDetBr"
        Me.RadioButtonDetBr.Size = New System.Drawing.Size(168, 21)
        Me.RadioButtonDetBr.TabIndex = 5
        Me.RadioButtonDetBr.TabStop = True
        Me.RadioButtonDetBr.Text = "Detailed bridging data"
        Me.RadioButtonDetBr.UseVisualStyleBackColor = True
        '
        'RadioButtonSumBr
        '
        Me.RadioButtonSumBr.AutoSize = True
        Me.RadioButtonSumBr.Location = New System.Drawing.Point(15, 23)
        Me.RadioButtonSumBr.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButtonSumBr.Name = "RadioButtonSumBr"
        Me.RadioButtonSumBr.Size = New System.Drawing.Size(194, 21)
        Me.RadioButtonSumBr.TabIndex = 6
        Me.RadioButtonSumBr.TabStop = True
        Me.RadioButtonSumBr.Text = "Summarised bridging data"
        Me.RadioButtonSumBr.UseVisualStyleBackColor = True
        '
        'chbxExtra
        '
        Me.chbxExtra.AutoSize = True
        Me.chbxExtra.Location = New System.Drawing.Point(47, 108)
        Me.chbxExtra.Margin = New System.Windows.Forms.Padding(4)
        Me.chbxExtra.Name = "chbxExtra"
        Me.chbxExtra.Size = New System.Drawing.Size(236, 21)
        Me.chbxExtra.TabIndex = 7
        Me.chbxExtra.Text = "Extra information for each bridge"
        Me.chbxExtra.UseVisualStyleBackColor = True
        '
        'chbxWireframe
        '
        Me.chbxWireframe.AutoSize = True
        Me.chbxWireframe.Location = New System.Drawing.Point(47, 80)
        Me.chbxWireframe.Margin = New System.Windows.Forms.Padding(4)
        Me.chbxWireframe.Name = "chbxWireframe"
        Me.chbxWireframe.Size = New System.Drawing.Size(196, 21)
        Me.chbxWireframe.TabIndex = 8
        Me.chbxWireframe.Text = "Bridging wireframe images"
        Me.chbxWireframe.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButtonSumBr)
        Me.GroupBox1.Controls.Add(Me.chbxWireframe)
        Me.GroupBox1.Controls.Add(Me.RadioButtonDetBr)
        Me.GroupBox1.Controls.Add(Me.chbxExtra)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(299, 150)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBoxCreateZoneGroups)
        Me.GroupBox2.Controls.Add(Me.CheckBoxJPADesigner)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDesignSAP)
        Me.GroupBox2.Controls.Add(Me.CheckBoxNHER)
        Me.GroupBox2.Location = New System.Drawing.Point(295, 4)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(304, 150)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        '
        'CheckBoxJPADesigner
        '
        Me.CheckBoxJPADesigner.AutoSize = True
        Me.CheckBoxJPADesigner.Location = New System.Drawing.Point(16, 53)
        Me.CheckBoxJPADesigner.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxJPADesigner.Name = "CheckBoxJPADesigner"
        Me.CheckBoxJPADesigner.Size = New System.Drawing.Size(148, 21)
        Me.CheckBoxJPADesigner.TabIndex = 2
        Me.CheckBoxJPADesigner.Text = "JPA Designer XML"
        Me.CheckBoxJPADesigner.UseVisualStyleBackColor = True
        '
        'CheckBoxDesignSAP
        '
        Me.CheckBoxDesignSAP.AutoSize = True
        Me.CheckBoxDesignSAP.Location = New System.Drawing.Point(16, 80)
        Me.CheckBoxDesignSAP.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxDesignSAP.Name = "CheckBoxDesignSAP"
        Me.CheckBoxDesignSAP.Size = New System.Drawing.Size(196, 21)
        Me.CheckBoxDesignSAP.TabIndex = 1
        Me.CheckBoxDesignSAP.Text = "Elmhurst Design SAP XML"
        Me.CheckBoxDesignSAP.UseVisualStyleBackColor = True
        '
        'CheckBoxNHER
        '
        Me.CheckBoxNHER.AutoSize = True
        Me.CheckBoxNHER.Location = New System.Drawing.Point(16, 24)
        Me.CheckBoxNHER.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxNHER.Name = "CheckBoxNHER"
        Me.CheckBoxNHER.Size = New System.Drawing.Size(214, 21)
        Me.CheckBoxNHER.TabIndex = 0
        Me.CheckBoxNHER.Text = "NHER Plan Assessor v6 XML"
        Me.CheckBoxNHER.UseVisualStyleBackColor = True
        '
        'cbBEZERO
        '
        Me.cbBEZERO.AutoSize = True
        Me.cbBEZERO.Location = New System.Drawing.Point(343, 181)
        Me.cbBEZERO.Name = "cbBEZERO"
        Me.cbBEZERO.Size = New System.Drawing.Size(18, 17)
        Me.cbBEZERO.TabIndex = 11
        Me.cbBEZERO.UseVisualStyleBackColor = True
        '
        'lblZeroBE
        '
        Me.lblZeroBE.AutoSize = True
        Me.lblZeroBE.Location = New System.Drawing.Point(367, 175)
        Me.lblZeroBE.Name = "lblZeroBE"
        Me.lblZeroBE.Size = New System.Drawing.Size(131, 17)
        Me.lblZeroBE.TabIndex = 12
        Me.lblZeroBE.Text = "Set Thickness Zero"
        '
        'CheckBoxCreateZoneGroups
        '
        Me.CheckBoxCreateZoneGroups.AutoSize = True
        Me.CheckBoxCreateZoneGroups.Location = New System.Drawing.Point(16, 108)
        Me.CheckBoxCreateZoneGroups.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxCreateZoneGroups.Name = "CheckBoxCreateZoneGroups"
        Me.CheckBoxCreateZoneGroups.Size = New System.Drawing.Size(265, 21)
        Me.CheckBoxCreateZoneGroups.TabIndex = 3
        Me.CheckBoxCreateZoneGroups.Text = "Create Zone Group for each Dwelling"
        Me.CheckBoxCreateZoneGroups.UseVisualStyleBackColor = True
        '
        'pnlGenerate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.lblZeroBE)
        Me.Controls.Add(Me.cbBEZERO)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.progLabel)
        Me.Controls.Add(Me.progBar)
        Me.Controls.Add(Me.Button1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "pnlGenerate"
        Me.Size = New System.Drawing.Size(603, 337)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents progBar As ProgressBar
    Friend WithEvents progLabel As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents RadioButtonDetBr As RadioButton
    Friend WithEvents RadioButtonSumBr As RadioButton
    Friend WithEvents chbxExtra As CheckBox
    Friend WithEvents chbxWireframe As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents CheckBoxNHER As CheckBox
    Friend WithEvents CheckBoxDesignSAP As CheckBox
    Friend WithEvents CheckBoxJPADesigner As CheckBox
    Friend WithEvents cbBEZERO As CheckBox
    Friend WithEvents lblZeroBE As Label
    Friend WithEvents CheckBoxCreateZoneGroups As CheckBox
End Class
