<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlZonesEdit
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
        Me.btnApply = New System.Windows.Forms.Button()
        Me.cmbZoneCategory = New System.Windows.Forms.ComboBox()
        Me.cmbSpaceType = New System.Windows.Forms.ComboBox()
        Me.lblZC = New System.Windows.Forms.Label()
        Me.lblST = New System.Windows.Forms.Label()
        Me.btnDiscardChanges = New System.Windows.Forms.Button()
        Me.cmbBuildingAreaType = New System.Windows.Forms.ComboBox()
        Me.lblBAT = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(4, 4)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(88, 42)
        Me.btnApply.TabIndex = 0
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'cmbZoneCategory
        '
        Me.cmbZoneCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZoneCategory.FormattingEnabled = True
        Me.cmbZoneCategory.Location = New System.Drawing.Point(3, 73)
        Me.cmbZoneCategory.Name = "cmbZoneCategory"
        Me.cmbZoneCategory.Size = New System.Drawing.Size(187, 21)
        Me.cmbZoneCategory.TabIndex = 1
        '
        'cmbSpaceType
        '
        Me.cmbSpaceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpaceType.FormattingEnabled = True
        Me.cmbSpaceType.Location = New System.Drawing.Point(4, 129)
        Me.cmbSpaceType.Name = "cmbSpaceType"
        Me.cmbSpaceType.Size = New System.Drawing.Size(189, 21)
        Me.cmbSpaceType.TabIndex = 2
        '
        'lblZC
        '
        Me.lblZC.AutoSize = True
        Me.lblZC.Location = New System.Drawing.Point(3, 54)
        Me.lblZC.Name = "lblZC"
        Me.lblZC.Size = New System.Drawing.Size(77, 13)
        Me.lblZC.TabIndex = 3
        Me.lblZC.Text = "Zone Category"
        '
        'lblST
        '
        Me.lblST.AutoSize = True
        Me.lblST.Location = New System.Drawing.Point(4, 110)
        Me.lblST.Name = "lblST"
        Me.lblST.Size = New System.Drawing.Size(62, 13)
        Me.lblST.TabIndex = 4
        Me.lblST.Text = "SpaceType"
        '
        'btnDiscardChanges
        '
        Me.btnDiscardChanges.Location = New System.Drawing.Point(98, 4)
        Me.btnDiscardChanges.Name = "btnDiscardChanges"
        Me.btnDiscardChanges.Size = New System.Drawing.Size(92, 42)
        Me.btnDiscardChanges.TabIndex = 5
        Me.btnDiscardChanges.Text = "Discard Changes"
        Me.btnDiscardChanges.UseVisualStyleBackColor = True
        '
        'cmbBuildingAreaType
        '
        Me.cmbBuildingAreaType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuildingAreaType.FormattingEnabled = True
        Me.cmbBuildingAreaType.Location = New System.Drawing.Point(4, 181)
        Me.cmbBuildingAreaType.Name = "cmbBuildingAreaType"
        Me.cmbBuildingAreaType.Size = New System.Drawing.Size(189, 21)
        Me.cmbBuildingAreaType.TabIndex = 6
        '
        'lblBAT
        '
        Me.lblBAT.AutoSize = True
        Me.lblBAT.Location = New System.Drawing.Point(4, 165)
        Me.lblBAT.Name = "lblBAT"
        Me.lblBAT.Size = New System.Drawing.Size(96, 13)
        Me.lblBAT.TabIndex = 7
        Me.lblBAT.Text = "Building Area Type"
        '
        'pnlZonesEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblBAT)
        Me.Controls.Add(Me.cmbBuildingAreaType)
        Me.Controls.Add(Me.btnDiscardChanges)
        Me.Controls.Add(Me.lblST)
        Me.Controls.Add(Me.lblZC)
        Me.Controls.Add(Me.cmbSpaceType)
        Me.Controls.Add(Me.cmbZoneCategory)
        Me.Controls.Add(Me.btnApply)
        Me.Name = "pnlZonesEdit"
        Me.Size = New System.Drawing.Size(193, 436)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents cmbZoneCategory As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSpaceType As System.Windows.Forms.ComboBox
    Friend WithEvents lblZC As System.Windows.Forms.Label
    Friend WithEvents lblST As System.Windows.Forms.Label
    Friend WithEvents btnDiscardChanges As System.Windows.Forms.Button
    Friend WithEvents cmbBuildingAreaType As System.Windows.Forms.ComboBox
    Friend WithEvents lblBAT As System.Windows.Forms.Label

End Class
