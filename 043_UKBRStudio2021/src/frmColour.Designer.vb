<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColour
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
        Me.tlpCol = New System.Windows.Forms.TableLayoutPanel()
        Me.grpOption = New System.Windows.Forms.GroupBox()
        Me.tlpOptions = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbMethod = New System.Windows.Forms.ComboBox()
        Me.grpGrouping = New System.Windows.Forms.GroupBox()
        Me.tlpGroup = New System.Windows.Forms.TableLayoutPanel()
        Me.tvwGroups = New EDSL.Controls.Tree.TreeViewAdv()
        Me.TreeColumn1 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn2 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn3 = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeTextBox1 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox2 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeIcon1 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpOutput = New System.Windows.Forms.GroupBox()
        Me.tlpOutput = New System.Windows.Forms.TableLayoutPanel()
        Me.radSource = New System.Windows.Forms.RadioButton()
        Me.radCopy = New System.Windows.Forms.RadioButton()
        Me.chkOpen = New System.Windows.Forms.CheckBox()
        Me.dlgColour = New System.Windows.Forms.ColorDialog()
        Me.tlpCol.SuspendLayout()
        Me.grpOption.SuspendLayout()
        Me.tlpOptions.SuspendLayout()
        Me.grpGrouping.SuspendLayout()
        Me.tlpGroup.SuspendLayout()
        Me.grpOutput.SuspendLayout()
        Me.tlpOutput.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpCol
        '
        Me.tlpCol.ColumnCount = 3
        Me.tlpCol.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpCol.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpCol.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpCol.Controls.Add(Me.grpOption, 0, 0)
        Me.tlpCol.Controls.Add(Me.grpGrouping, 0, 1)
        Me.tlpCol.Controls.Add(Me.btnOK, 1, 3)
        Me.tlpCol.Controls.Add(Me.btnCancel, 2, 3)
        Me.tlpCol.Controls.Add(Me.grpOutput, 0, 2)
        Me.tlpCol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpCol.Location = New System.Drawing.Point(0, 0)
        Me.tlpCol.Name = "tlpCol"
        Me.tlpCol.RowCount = 4
        Me.tlpCol.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCol.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpCol.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCol.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpCol.Size = New System.Drawing.Size(496, 381)
        Me.tlpCol.TabIndex = 0
        '
        'grpOption
        '
        Me.grpOption.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpCol.SetColumnSpan(Me.grpOption, 3)
        Me.grpOption.Controls.Add(Me.tlpOptions)
        Me.grpOption.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpOption.Location = New System.Drawing.Point(3, 3)
        Me.grpOption.Name = "grpOption"
        Me.grpOption.Size = New System.Drawing.Size(490, 50)
        Me.grpOption.TabIndex = 2
        Me.grpOption.TabStop = False
        Me.grpOption.Text = "Colouring Method"
        '
        'tlpOptions
        '
        Me.tlpOptions.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpOptions.ColumnCount = 1
        Me.tlpOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpOptions.Controls.Add(Me.cmbMethod, 0, 0)
        Me.tlpOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpOptions.Location = New System.Drawing.Point(3, 16)
        Me.tlpOptions.Name = "tlpOptions"
        Me.tlpOptions.RowCount = 1
        Me.tlpOptions.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpOptions.Size = New System.Drawing.Size(484, 31)
        Me.tlpOptions.TabIndex = 0
        '
        'cmbMethod
        '
        Me.cmbMethod.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMethod.FormattingEnabled = True
        Me.cmbMethod.Items.AddRange(New Object() {"HVAC Systems", "Output Group"})
        Me.cmbMethod.Location = New System.Drawing.Point(3, 5)
        Me.cmbMethod.Name = "cmbMethod"
        Me.cmbMethod.Size = New System.Drawing.Size(478, 21)
        Me.cmbMethod.TabIndex = 0
        '
        'grpGrouping
        '
        Me.tlpCol.SetColumnSpan(Me.grpGrouping, 3)
        Me.grpGrouping.Controls.Add(Me.tlpGroup)
        Me.grpGrouping.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpGrouping.Location = New System.Drawing.Point(3, 59)
        Me.grpGrouping.Name = "grpGrouping"
        Me.grpGrouping.Size = New System.Drawing.Size(490, 215)
        Me.grpGrouping.TabIndex = 3
        Me.grpGrouping.TabStop = False
        Me.grpGrouping.Text = "Groups"
        '
        'tlpGroup
        '
        Me.tlpGroup.ColumnCount = 1
        Me.tlpGroup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpGroup.Controls.Add(Me.tvwGroups, 0, 0)
        Me.tlpGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpGroup.Location = New System.Drawing.Point(3, 16)
        Me.tlpGroup.Name = "tlpGroup"
        Me.tlpGroup.RowCount = 1
        Me.tlpGroup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpGroup.Size = New System.Drawing.Size(484, 196)
        Me.tlpGroup.TabIndex = 0
        '
        'tvwGroups
        '
        Me.tvwGroups.BackColor = System.Drawing.SystemColors.Window
        Me.tvwGroups.Columns.Add(Me.TreeColumn1)
        Me.tvwGroups.Columns.Add(Me.TreeColumn2)
        Me.tvwGroups.Columns.Add(Me.TreeColumn3)
        Me.tvwGroups.DefaultToolTipProvider = Nothing
        Me.tvwGroups.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwGroups.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwGroups.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwGroups.Location = New System.Drawing.Point(3, 3)
        Me.tvwGroups.Model = Nothing
        Me.tvwGroups.Name = "tvwGroups"
        Me.tvwGroups.NodeControls.Add(Me.NodeTextBox1)
        Me.tvwGroups.NodeControls.Add(Me.NodeTextBox2)
        Me.tvwGroups.NodeControls.Add(Me.NodeIcon1)
        Me.tvwGroups.SelectedNode = Nothing
        Me.tvwGroups.ShowLines = False
        Me.tvwGroups.ShowPlusMinus = False
        Me.tvwGroups.Size = New System.Drawing.Size(478, 190)
        Me.tvwGroups.TabIndex = 0
        Me.tvwGroups.Text = "TreeViewAdv1"
        Me.tvwGroups.UseColumns = True
        '
        'TreeColumn1
        '
        Me.TreeColumn1.Header = "Group"
        Me.TreeColumn1.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn1.TooltipText = Nothing
        Me.TreeColumn1.Width = 240
        '
        'TreeColumn2
        '
        Me.TreeColumn2.Header = "No. Zones"
        Me.TreeColumn2.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn2.TooltipText = Nothing
        Me.TreeColumn2.Width = 75
        '
        'TreeColumn3
        '
        Me.TreeColumn3.Header = "Colour"
        Me.TreeColumn3.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn3.TooltipText = Nothing
        Me.TreeColumn3.Width = 75
        '
        'NodeTextBox1
        '
        Me.NodeTextBox1.DataPropertyName = "Text"
        Me.NodeTextBox1.EditEnabled = False
        Me.NodeTextBox1.IncrementalSearchEnabled = True
        Me.NodeTextBox1.LeftMargin = 3
        Me.NodeTextBox1.ParentColumn = Me.TreeColumn1
        '
        'NodeTextBox2
        '
        Me.NodeTextBox2.DataPropertyName = "Num"
        Me.NodeTextBox2.EditEnabled = False
        Me.NodeTextBox2.IncrementalSearchEnabled = True
        Me.NodeTextBox2.LeftMargin = 3
        Me.NodeTextBox2.ParentColumn = Me.TreeColumn2
        '
        'NodeIcon1
        '
        Me.NodeIcon1.DataPropertyName = "Col"
        Me.NodeIcon1.LeftMargin = 1
        Me.NodeIcon1.ParentColumn = Me.TreeColumn3
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(299, 356)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(94, 22)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "Apply Changes"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(399, 356)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(94, 22)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'grpOutput
        '
        Me.tlpCol.SetColumnSpan(Me.grpOutput, 3)
        Me.grpOutput.Controls.Add(Me.tlpOutput)
        Me.grpOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpOutput.Location = New System.Drawing.Point(3, 280)
        Me.grpOutput.Name = "grpOutput"
        Me.grpOutput.Size = New System.Drawing.Size(490, 70)
        Me.grpOutput.TabIndex = 4
        Me.grpOutput.TabStop = False
        Me.grpOutput.Text = "Output Options"
        '
        'tlpOutput
        '
        Me.tlpOutput.ColumnCount = 2
        Me.tlpOutput.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpOutput.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpOutput.Controls.Add(Me.radSource, 0, 0)
        Me.tlpOutput.Controls.Add(Me.radCopy, 0, 1)
        Me.tlpOutput.Controls.Add(Me.chkOpen, 1, 0)
        Me.tlpOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpOutput.Location = New System.Drawing.Point(3, 16)
        Me.tlpOutput.Name = "tlpOutput"
        Me.tlpOutput.RowCount = 2
        Me.tlpOutput.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpOutput.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpOutput.Size = New System.Drawing.Size(484, 51)
        Me.tlpOutput.TabIndex = 0
        '
        'radSource
        '
        Me.radSource.AutoSize = True
        Me.radSource.Location = New System.Drawing.Point(20, 3)
        Me.radSource.Margin = New System.Windows.Forms.Padding(20, 3, 3, 3)
        Me.radSource.Name = "radSource"
        Me.radSource.Size = New System.Drawing.Size(110, 17)
        Me.radSource.TabIndex = 0
        Me.radSource.Text = "Use source model"
        Me.radSource.UseVisualStyleBackColor = True
        '
        'radCopy
        '
        Me.radCopy.AutoSize = True
        Me.radCopy.Checked = True
        Me.radCopy.Location = New System.Drawing.Point(20, 26)
        Me.radCopy.Margin = New System.Windows.Forms.Padding(20, 3, 3, 3)
        Me.radCopy.Name = "radCopy"
        Me.radCopy.Size = New System.Drawing.Size(160, 17)
        Me.radCopy.TabIndex = 1
        Me.radCopy.TabStop = True
        Me.radCopy.Text = "Create copy of source model"
        Me.radCopy.UseVisualStyleBackColor = True
        '
        'chkOpen
        '
        Me.chkOpen.AutoSize = True
        Me.chkOpen.Checked = True
        Me.chkOpen.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOpen.Location = New System.Drawing.Point(203, 3)
        Me.chkOpen.Margin = New System.Windows.Forms.Padding(20, 3, 3, 3)
        Me.chkOpen.Name = "chkOpen"
        Me.chkOpen.Size = New System.Drawing.Size(157, 17)
        Me.chkOpen.TabIndex = 0
        Me.chkOpen.Text = "Open 3D Model after export"
        Me.chkOpen.UseVisualStyleBackColor = True
        '
        'dlgColour
        '
        Me.dlgColour.AnyColor = True
        Me.dlgColour.SolidColorOnly = True
        '
        'frmColour
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 381)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpCol)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColour"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Recolour 3D Model"
        Me.TopMost = True
        Me.tlpCol.ResumeLayout(False)
        Me.grpOption.ResumeLayout(False)
        Me.tlpOptions.ResumeLayout(False)
        Me.grpGrouping.ResumeLayout(False)
        Me.tlpGroup.ResumeLayout(False)
        Me.grpOutput.ResumeLayout(False)
        Me.tlpOutput.ResumeLayout(False)
        Me.tlpOutput.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpCol As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpOption As System.Windows.Forms.GroupBox
    Friend WithEvents tlpOptions As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmbMethod As System.Windows.Forms.ComboBox
    Friend WithEvents grpGrouping As System.Windows.Forms.GroupBox
    Friend WithEvents tlpGroup As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpOutput As System.Windows.Forms.GroupBox
    Friend WithEvents tlpOutput As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chkOpen As System.Windows.Forms.CheckBox
    Friend WithEvents radSource As System.Windows.Forms.RadioButton
    Friend WithEvents radCopy As System.Windows.Forms.RadioButton
    Friend WithEvents tvwGroups As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents TreeColumn1 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TreeColumn2 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TreeColumn3 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents NodeTextBox1 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeTextBox2 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeIcon1 As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents dlgColour As System.Windows.Forms.ColorDialog
End Class
