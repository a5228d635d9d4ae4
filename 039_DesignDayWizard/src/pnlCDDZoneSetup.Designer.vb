<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlCDDZoneSetup
    Inherits DesignDayWizard.pnlBase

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlCDDZoneSetup))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblZoneFilter = New System.Windows.Forms.Label()
        Me.ntxtSizeMargin = New EDSL.Controls.NumericTextBox()
        Me.grpAvailableZones = New System.Windows.Forms.GroupBox()
        Me.tvwAvailableZones = New EDSL.Controls.Tree.TreeViewAdv()
        Me.TcZones = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeIcon1 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.NodeTextBox1 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.grpReportZones = New System.Windows.Forms.GroupBox()
        Me.tvwSizedZones = New EDSL.Controls.Tree.TreeViewAdv()
        Me.TcSizedZones = New EDSL.Controls.Tree.TreeColumn()
        Me.TcAssignedIC = New EDSL.Controls.Tree.TreeColumn()
        Me.TcSizeFactor = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeIcon2 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.Zones = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.SizeFactor = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.AssignedIC = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.grpIcAssignment = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.radIcUserAssigned = New System.Windows.Forms.RadioButton()
        Me.radIcByDaytype = New System.Windows.Forms.RadioButton()
        Me.lblICs = New System.Windows.Forms.Label()
        Me.lblDaytype = New System.Windows.Forms.Label()
        Me.cbxDaytypes = New System.Windows.Forms.ComboBox()
        Me.cbxICs = New System.Windows.Forms.ComboBox()
        Me.lblSizeFactor = New System.Windows.Forms.Label()
        Me.btnSet = New System.Windows.Forms.Button()
        Me.imgs = New System.Windows.Forms.ImageList(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.grpAvailableZones.SuspendLayout()
        Me.grpReportZones.SuspendLayout()
        Me.grpIcAssignment.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.SystemColors.Control
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblZoneFilter, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.ntxtSizeMargin, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.grpAvailableZones, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.grpReportZones, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.txtFilter, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.grpIcAssignment, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSizeFactor, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSet, 3, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(712, 519)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'lblZoneFilter
        '
        Me.lblZoneFilter.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblZoneFilter.AutoSize = True
        Me.lblZoneFilter.Location = New System.Drawing.Point(3, 111)
        Me.lblZoneFilter.Name = "lblZoneFilter"
        Me.lblZoneFilter.Size = New System.Drawing.Size(60, 13)
        Me.lblZoneFilter.TabIndex = 4
        Me.lblZoneFilter.Text = "Zone Filter:"
        '
        'ntxtSizeMargin
        '
        Me.ntxtSizeMargin.AllowDecimalSeperator = False
        Me.ntxtSizeMargin.AllowNegativeSign = False
        Me.ntxtSizeMargin.Location = New System.Drawing.Point(78, 83)
        Me.ntxtSizeMargin.Name = "ntxtSizeMargin"
        Me.ntxtSizeMargin.Size = New System.Drawing.Size(44, 20)
        Me.ntxtSizeMargin.TabIndex = 1
        Me.ntxtSizeMargin.Text = "1"
        '
        'grpAvailableZones
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.grpAvailableZones, 3)
        Me.grpAvailableZones.Controls.Add(Me.tvwAvailableZones)
        Me.grpAvailableZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpAvailableZones.Location = New System.Drawing.Point(3, 133)
        Me.grpAvailableZones.Name = "grpAvailableZones"
        Me.grpAvailableZones.Size = New System.Drawing.Size(337, 383)
        Me.grpAvailableZones.TabIndex = 5
        Me.grpAvailableZones.TabStop = False
        Me.grpAvailableZones.Text = "Available Zones"
        '
        'tvwAvailableZones
        '
        Me.tvwAvailableZones.AllowDrop = True
        Me.tvwAvailableZones.BackColor = System.Drawing.SystemColors.Window
        Me.tvwAvailableZones.Columns.Add(Me.TcZones)
        Me.tvwAvailableZones.DefaultToolTipProvider = Nothing
        Me.tvwAvailableZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwAvailableZones.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwAvailableZones.FullRowSelect = True
        Me.tvwAvailableZones.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwAvailableZones.Location = New System.Drawing.Point(3, 16)
        Me.tvwAvailableZones.Model = Nothing
        Me.tvwAvailableZones.Name = "tvwAvailableZones"
        Me.tvwAvailableZones.NodeControls.Add(Me.NodeIcon1)
        Me.tvwAvailableZones.NodeControls.Add(Me.NodeTextBox1)
        Me.tvwAvailableZones.SelectedNode = Nothing
        Me.tvwAvailableZones.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwAvailableZones.Size = New System.Drawing.Size(331, 364)
        Me.tvwAvailableZones.TabIndex = 0
        Me.tvwAvailableZones.Text = "TreeViewAdv1"
        Me.tvwAvailableZones.UseColumns = True
        '
        'TcZones
        '
        Me.TcZones.Header = "Zones"
        Me.TcZones.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TcZones.TooltipText = Nothing
        Me.TcZones.Width = 300
        '
        'NodeIcon1
        '
        Me.NodeIcon1.DataPropertyName = "Image"
        Me.NodeIcon1.LeftMargin = 1
        Me.NodeIcon1.ParentColumn = Me.TcZones
        '
        'NodeTextBox1
        '
        Me.NodeTextBox1.DataPropertyName = "Text"
        Me.NodeTextBox1.IncrementalSearchEnabled = True
        Me.NodeTextBox1.LeftMargin = 3
        Me.NodeTextBox1.ParentColumn = Me.TcZones
        '
        'grpReportZones
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.grpReportZones, 2)
        Me.grpReportZones.Controls.Add(Me.tvwSizedZones)
        Me.grpReportZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpReportZones.Location = New System.Drawing.Point(346, 133)
        Me.grpReportZones.Name = "grpReportZones"
        Me.grpReportZones.Size = New System.Drawing.Size(363, 383)
        Me.grpReportZones.TabIndex = 6
        Me.grpReportZones.TabStop = False
        Me.grpReportZones.Text = "Zones to be Sized"
        '
        'tvwSizedZones
        '
        Me.tvwSizedZones.AllowDrop = True
        Me.tvwSizedZones.BackColor = System.Drawing.SystemColors.Window
        Me.tvwSizedZones.Columns.Add(Me.TcSizedZones)
        Me.tvwSizedZones.Columns.Add(Me.TcAssignedIC)
        Me.tvwSizedZones.Columns.Add(Me.TcSizeFactor)
        Me.tvwSizedZones.DefaultToolTipProvider = Nothing
        Me.tvwSizedZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwSizedZones.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwSizedZones.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwSizedZones.Location = New System.Drawing.Point(3, 16)
        Me.tvwSizedZones.Model = Nothing
        Me.tvwSizedZones.Name = "tvwSizedZones"
        Me.tvwSizedZones.NodeControls.Add(Me.NodeIcon2)
        Me.tvwSizedZones.NodeControls.Add(Me.Zones)
        Me.tvwSizedZones.NodeControls.Add(Me.SizeFactor)
        Me.tvwSizedZones.NodeControls.Add(Me.AssignedIC)
        Me.tvwSizedZones.SelectedNode = Nothing
        Me.tvwSizedZones.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwSizedZones.Size = New System.Drawing.Size(357, 364)
        Me.tvwSizedZones.TabIndex = 0
        Me.tvwSizedZones.Text = "TreeViewAdv1"
        Me.tvwSizedZones.UseColumns = True
        '
        'TcSizedZones
        '
        Me.TcSizedZones.Header = "Zones"
        Me.TcSizedZones.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TcSizedZones.TooltipText = Nothing
        Me.TcSizedZones.Width = 225
        '
        'TcAssignedIC
        '
        Me.TcAssignedIC.Header = "Assigned IC"
        Me.TcAssignedIC.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TcAssignedIC.TooltipText = Nothing
        Me.TcAssignedIC.Width = 175
        '
        'TcSizeFactor
        '
        Me.TcSizeFactor.Header = "Size Factor"
        Me.TcSizeFactor.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TcSizeFactor.TooltipText = Nothing
        Me.TcSizeFactor.Width = 75
        '
        'NodeIcon2
        '
        Me.NodeIcon2.DataPropertyName = "Image"
        Me.NodeIcon2.LeftMargin = 1
        Me.NodeIcon2.ParentColumn = Me.TcSizedZones
        '
        'Zones
        '
        Me.Zones.DataPropertyName = "Text"
        Me.Zones.IncrementalSearchEnabled = True
        Me.Zones.LeftMargin = 3
        Me.Zones.ParentColumn = Me.TcSizedZones
        '
        'SizeFactor
        '
        Me.SizeFactor.DataPropertyName = "SizeFactor"
        Me.SizeFactor.IncrementalSearchEnabled = True
        Me.SizeFactor.LeftMargin = 3
        Me.SizeFactor.ParentColumn = Me.TcSizeFactor
        '
        'AssignedIC
        '
        Me.AssignedIC.DataPropertyName = "AssignedIC"
        Me.AssignedIC.IncrementalSearchEnabled = True
        Me.AssignedIC.LeftMargin = 3
        Me.AssignedIC.ParentColumn = Me.TcAssignedIC
        '
        'txtFilter
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.txtFilter, 4)
        Me.txtFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtFilter.Location = New System.Drawing.Point(78, 108)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(631, 20)
        Me.txtFilter.TabIndex = 7
        '
        'grpIcAssignment
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.grpIcAssignment, 5)
        Me.grpIcAssignment.Controls.Add(Me.TableLayoutPanel3)
        Me.grpIcAssignment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpIcAssignment.Location = New System.Drawing.Point(3, 3)
        Me.grpIcAssignment.Name = "grpIcAssignment"
        Me.grpIcAssignment.Size = New System.Drawing.Size(706, 74)
        Me.grpIcAssignment.TabIndex = 9
        Me.grpIcAssignment.TabStop = False
        Me.grpIcAssignment.Text = "GroupBox1"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 7
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.radIcUserAssigned, 4, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.radIcByDaytype, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lblICs, 4, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.lblDaytype, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.cbxDaytypes, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.cbxICs, 5, 1)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(700, 55)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'radIcUserAssigned
        '
        Me.radIcUserAssigned.AutoSize = True
        Me.TableLayoutPanel3.SetColumnSpan(Me.radIcUserAssigned, 3)
        Me.radIcUserAssigned.Location = New System.Drawing.Point(340, 3)
        Me.radIcUserAssigned.Name = "radIcUserAssigned"
        Me.radIcUserAssigned.Size = New System.Drawing.Size(284, 17)
        Me.radIcUserAssigned.TabIndex = 1
        Me.radIcUserAssigned.TabStop = True
        Me.radIcUserAssigned.Text = "Assign internal conditions to zones by internal condition"
        Me.radIcUserAssigned.UseVisualStyleBackColor = True
        '
        'radIcByDaytype
        '
        Me.radIcByDaytype.AutoSize = True
        Me.TableLayoutPanel3.SetColumnSpan(Me.radIcByDaytype, 4)
        Me.radIcByDaytype.Location = New System.Drawing.Point(3, 3)
        Me.radIcByDaytype.Name = "radIcByDaytype"
        Me.radIcByDaytype.Size = New System.Drawing.Size(308, 17)
        Me.radIcByDaytype.TabIndex = 0
        Me.radIcByDaytype.TabStop = True
        Me.radIcByDaytype.Text = "Assign internal conditions to zones using an existing daytype"
        Me.radIcByDaytype.UseVisualStyleBackColor = True
        '
        'lblICs
        '
        Me.lblICs.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblICs.AutoSize = True
        Me.lblICs.Location = New System.Drawing.Point(340, 34)
        Me.lblICs.Name = "lblICs"
        Me.lblICs.Size = New System.Drawing.Size(135, 13)
        Me.lblICs.TabIndex = 3
        Me.lblICs.Text = "Selected internal condition:"
        '
        'lblDaytype
        '
        Me.lblDaytype.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblDaytype.AutoSize = True
        Me.lblDaytype.Location = New System.Drawing.Point(3, 34)
        Me.lblDaytype.Name = "lblDaytype"
        Me.lblDaytype.Size = New System.Drawing.Size(94, 13)
        Me.lblDaytype.TabIndex = 2
        Me.lblDaytype.Text = "Selected Daytype:"
        '
        'cbxDaytypes
        '
        Me.cbxDaytypes.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbxDaytypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDaytypes.FormattingEnabled = True
        Me.cbxDaytypes.Location = New System.Drawing.Point(103, 30)
        Me.cbxDaytypes.Name = "cbxDaytypes"
        Me.cbxDaytypes.Size = New System.Drawing.Size(194, 21)
        Me.cbxDaytypes.TabIndex = 1
        '
        'cbxICs
        '
        Me.cbxICs.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbxICs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxICs.FormattingEnabled = True
        Me.cbxICs.Location = New System.Drawing.Point(490, 30)
        Me.cbxICs.Name = "cbxICs"
        Me.cbxICs.Size = New System.Drawing.Size(194, 21)
        Me.cbxICs.TabIndex = 8
        '
        'lblSizeFactor
        '
        Me.lblSizeFactor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSizeFactor.AutoSize = True
        Me.lblSizeFactor.Location = New System.Drawing.Point(3, 86)
        Me.lblSizeFactor.Name = "lblSizeFactor"
        Me.lblSizeFactor.Size = New System.Drawing.Size(66, 13)
        Me.lblSizeFactor.TabIndex = 10
        Me.lblSizeFactor.Text = "Size Factor: "
        '
        'btnSet
        '
        Me.btnSet.Location = New System.Drawing.Point(346, 83)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Size = New System.Drawing.Size(75, 19)
        Me.btnSet.TabIndex = 11
        Me.btnSet.Text = "...Set"
        Me.btnSet.UseVisualStyleBackColor = True
        '
        'imgs
        '
        Me.imgs.ImageStream = CType(resources.GetObject("imgs.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgs.TransparentColor = System.Drawing.Color.Transparent
        Me.imgs.Images.SetKeyName(0, "Zone")
        Me.imgs.Images.SetKeyName(1, "ZoneGroup")
        Me.imgs.Images.SetKeyName(2, "TBDDoc")
        '
        'pnlCDDZoneSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Red
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "pnlCDDZoneSetup"
        Me.Size = New System.Drawing.Size(712, 519)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.grpAvailableZones.ResumeLayout(False)
        Me.grpReportZones.ResumeLayout(False)
        Me.grpIcAssignment.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents radIcByDaytype As RadioButton
    Friend WithEvents radIcUserAssigned As RadioButton
    Friend WithEvents lblDaytype As Label
    Friend WithEvents lblICs As Label
    Friend WithEvents lblZoneFilter As Label
    Friend WithEvents grpAvailableZones As GroupBox
    Friend WithEvents grpReportZones As GroupBox
    Friend WithEvents tvwAvailableZones As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tvwSizedZones As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents imgs As ImageList
    Friend WithEvents TcZones As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents NodeIcon1 As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents NodeTextBox1 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents TcSizedZones As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents NodeIcon2 As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents Zones As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents txtFilter As TextBox
    Friend WithEvents cbxDaytypes As ComboBox
    Friend WithEvents cbxICs As ComboBox
    Friend WithEvents TcSizeFactor As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents SizeFactor As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents ntxtSizeMargin As EDSL.Controls.NumericTextBox
    Friend WithEvents grpIcAssignment As GroupBox
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents lblSizeFactor As Label
    Friend WithEvents TcAssignedIC As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents AssignedIC As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents btnSet As Button
End Class
