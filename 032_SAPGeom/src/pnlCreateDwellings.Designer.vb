<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlCreateDwellings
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlCreateDwellings))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.tvaUZones = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcZones = New EDSL.Controls.Tree.TreeColumn()
        Me.nodZonIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodZonText = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.tsButtonZoneExpand = New System.Windows.Forms.ToolStripButton()
        Me.tsButtonZoneCollapse = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.tvaDwellings = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcDwellings = New EDSL.Controls.Tree.TreeColumn()
        Me.tcZoneCount = New EDSL.Controls.Tree.TreeColumn()
        Me.nodDwelIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodDwelName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodZoneCount = New EDSL.Controls.Tree.NodeControls.NodeIntegerTextBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsButtonAddDwelling = New System.Windows.Forms.ToolStripButton()
        Me.tsButtonAddColdArea = New System.Windows.Forms.ToolStripButton()
        Me.tsDeleteDwelling = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsButtonDwelExpand = New System.Windows.Forms.ToolStripButton()
        Me.tsButtonDwelCollapse = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.comboAddBy = New System.Windows.Forms.ToolStripComboBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(700, 500)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel3)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(20, 20)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(20)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(310, 460)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Unassigned Zones"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.tvaUZones, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.ToolStrip2, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(304, 441)
        Me.TableLayoutPanel3.TabIndex = 1
        '
        'tvaUZones
        '
        Me.tvaUZones.AllowDrop = True
        Me.tvaUZones.BackColor = System.Drawing.SystemColors.Window
        Me.tvaUZones.Columns.Add(Me.tcZones)
        Me.tvaUZones.DefaultToolTipProvider = Nothing
        Me.tvaUZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaUZones.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaUZones.FullRowSelect = True
        Me.tvaUZones.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaUZones.Location = New System.Drawing.Point(3, 28)
        Me.tvaUZones.Model = Nothing
        Me.tvaUZones.Name = "tvaUZones"
        Me.tvaUZones.NodeControls.Add(Me.nodZonIcon)
        Me.tvaUZones.NodeControls.Add(Me.nodZonText)
        Me.tvaUZones.SelectedNode = Nothing
        Me.tvaUZones.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaUZones.Size = New System.Drawing.Size(298, 410)
        Me.tvaUZones.TabIndex = 0
        Me.tvaUZones.Text = "Unassigned Zones"
        Me.tvaUZones.UseColumns = True
        '
        'tcZones
        '
        Me.tcZones.Header = "Zones"
        Me.tcZones.Sortable = True
        Me.tcZones.SortOrder = System.Windows.Forms.SortOrder.Ascending
        Me.tcZones.TooltipText = Nothing
        Me.tcZones.Width = 250
        '
        'nodZonIcon
        '
        Me.nodZonIcon.DataPropertyName = "Image"
        Me.nodZonIcon.LeftMargin = 1
        Me.nodZonIcon.ParentColumn = Me.tcZones
        '
        'nodZonText
        '
        Me.nodZonText.DataPropertyName = "Name"
        Me.nodZonText.EditEnabled = False
        Me.nodZonText.IncrementalSearchEnabled = True
        Me.nodZonText.LeftMargin = 3
        Me.nodZonText.ParentColumn = Me.tcZones
        Me.nodZonText.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsButtonZoneExpand, Me.tsButtonZoneCollapse})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(304, 25)
        Me.ToolStrip2.TabIndex = 1
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'tsButtonZoneExpand
        '
        Me.tsButtonZoneExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsButtonZoneExpand.Image = CType(resources.GetObject("tsButtonZoneExpand.Image"), System.Drawing.Image)
        Me.tsButtonZoneExpand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButtonZoneExpand.Name = "tsButtonZoneExpand"
        Me.tsButtonZoneExpand.Size = New System.Drawing.Size(23, 22)
        Me.tsButtonZoneExpand.Text = "ToolStripButton1"
        Me.tsButtonZoneExpand.ToolTipText = "Expand"
        '
        'tsButtonZoneCollapse
        '
        Me.tsButtonZoneCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsButtonZoneCollapse.Image = CType(resources.GetObject("tsButtonZoneCollapse.Image"), System.Drawing.Image)
        Me.tsButtonZoneCollapse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButtonZoneCollapse.Name = "tsButtonZoneCollapse"
        Me.tsButtonZoneCollapse.Size = New System.Drawing.Size(23, 22)
        Me.tsButtonZoneCollapse.Text = "ToolStripButton2"
        Me.tsButtonZoneCollapse.ToolTipText = "Collapse"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(370, 20)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(20)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(310, 460)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Dwellings"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.tvaDwellings, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ToolStrip1, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(304, 441)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'tvaDwellings
        '
        Me.tvaDwellings.AllowDrop = True
        Me.tvaDwellings.AsyncExpanding = True
        Me.tvaDwellings.BackColor = System.Drawing.SystemColors.Window
        Me.tvaDwellings.Columns.Add(Me.tcDwellings)
        Me.tvaDwellings.Columns.Add(Me.tcZoneCount)
        Me.tvaDwellings.DefaultToolTipProvider = Nothing
        Me.tvaDwellings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaDwellings.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaDwellings.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaDwellings.Location = New System.Drawing.Point(3, 28)
        Me.tvaDwellings.Model = Nothing
        Me.tvaDwellings.Name = "tvaDwellings"
        Me.tvaDwellings.NodeControls.Add(Me.nodDwelIcon)
        Me.tvaDwellings.NodeControls.Add(Me.nodDwelName)
        Me.tvaDwellings.NodeControls.Add(Me.nodZoneCount)
        Me.tvaDwellings.SelectedNode = Nothing
        Me.tvaDwellings.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.MultiSameParent
        Me.tvaDwellings.Size = New System.Drawing.Size(298, 410)
        Me.tvaDwellings.TabIndex = 0
        Me.tvaDwellings.Text = "Dwellings"
        Me.tvaDwellings.UseColumns = True
        '
        'tcDwellings
        '
        Me.tcDwellings.Header = "Dwellings"
        Me.tcDwellings.Sortable = True
        Me.tcDwellings.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDwellings.TooltipText = Nothing
        Me.tcDwellings.Width = 200
        '
        'tcZoneCount
        '
        Me.tcZoneCount.Header = "Zones"
        Me.tcZoneCount.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcZoneCount.TooltipText = Nothing
        '
        'nodDwelIcon
        '
        Me.nodDwelIcon.DataPropertyName = "Image"
        Me.nodDwelIcon.LeftMargin = 1
        Me.nodDwelIcon.ParentColumn = Me.tcDwellings
        '
        'nodDwelName
        '
        Me.nodDwelName.DataPropertyName = "Name"
        Me.nodDwelName.IncrementalSearchEnabled = True
        Me.nodDwelName.LeftMargin = 3
        Me.nodDwelName.ParentColumn = Me.tcDwellings
        Me.nodDwelName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodZoneCount
        '
        Me.nodZoneCount.DataPropertyName = "ZoneCount"
        Me.nodZoneCount.EditEnabled = False
        Me.nodZoneCount.IncrementalSearchEnabled = True
        Me.nodZoneCount.LeftMargin = 3
        Me.nodZoneCount.ParentColumn = Me.tcZoneCount
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsButtonAddDwelling, Me.tsButtonAddColdArea, Me.tsDeleteDwelling, Me.ToolStripSeparator1, Me.tsButtonDwelExpand, Me.tsButtonDwelCollapse, Me.ToolStripSeparator2, Me.comboAddBy})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(304, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsButtonAddDwelling
        '
        Me.tsButtonAddDwelling.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsButtonAddDwelling.Image = CType(resources.GetObject("tsButtonAddDwelling.Image"), System.Drawing.Image)
        Me.tsButtonAddDwelling.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButtonAddDwelling.Name = "tsButtonAddDwelling"
        Me.tsButtonAddDwelling.Size = New System.Drawing.Size(23, 22)
        Me.tsButtonAddDwelling.Text = "ToolStripButton1"
        Me.tsButtonAddDwelling.ToolTipText = "Add a Dwelling"
        '
        'tsButtonAddColdArea
        '
        Me.tsButtonAddColdArea.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsButtonAddColdArea.Image = CType(resources.GetObject("tsButtonAddColdArea.Image"), System.Drawing.Image)
        Me.tsButtonAddColdArea.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButtonAddColdArea.Name = "tsButtonAddColdArea"
        Me.tsButtonAddColdArea.Size = New System.Drawing.Size(23, 22)
        Me.tsButtonAddColdArea.Text = "ToolStripButton1"
        Me.tsButtonAddColdArea.ToolTipText = "Add a Cold Area"
        '
        'tsDeleteDwelling
        '
        Me.tsDeleteDwelling.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsDeleteDwelling.Image = CType(resources.GetObject("tsDeleteDwelling.Image"), System.Drawing.Image)
        Me.tsDeleteDwelling.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsDeleteDwelling.Name = "tsDeleteDwelling"
        Me.tsDeleteDwelling.Size = New System.Drawing.Size(23, 22)
        Me.tsDeleteDwelling.Text = "ToolStripButton1"
        Me.tsDeleteDwelling.ToolTipText = "Delete"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsButtonDwelExpand
        '
        Me.tsButtonDwelExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsButtonDwelExpand.Image = CType(resources.GetObject("tsButtonDwelExpand.Image"), System.Drawing.Image)
        Me.tsButtonDwelExpand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButtonDwelExpand.Name = "tsButtonDwelExpand"
        Me.tsButtonDwelExpand.Size = New System.Drawing.Size(23, 22)
        Me.tsButtonDwelExpand.Text = "ToolStripButton1"
        Me.tsButtonDwelExpand.ToolTipText = "Expand"
        '
        'tsButtonDwelCollapse
        '
        Me.tsButtonDwelCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsButtonDwelCollapse.Image = CType(resources.GetObject("tsButtonDwelCollapse.Image"), System.Drawing.Image)
        Me.tsButtonDwelCollapse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButtonDwelCollapse.Name = "tsButtonDwelCollapse"
        Me.tsButtonDwelCollapse.Size = New System.Drawing.Size(23, 22)
        Me.tsButtonDwelCollapse.Text = "ToolStripButton2"
        Me.tsButtonDwelCollapse.ToolTipText = "Collapse"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'comboAddBy
        '
        Me.comboAddBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboAddBy.Items.AddRange(New Object() {"Default", "Dwelling per Group", "Dwelling per Zone"})
        Me.comboAddBy.Name = "comboAddBy"
        Me.comboAddBy.Size = New System.Drawing.Size(135, 25)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "iconZoneGroup.png")
        Me.ImageList1.Images.SetKeyName(1, "iconZone.png")
        Me.ImageList1.Images.SetKeyName(2, "iconDwel.png")
        Me.ImageList1.Images.SetKeyName(3, "iconColdArea.png")
        '
        'pnlCreateDwellings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "pnlCreateDwellings"
        Me.Size = New System.Drawing.Size(700, 500)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents tvaUZones As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcZones As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodZonText As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tvaDwellings As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcDwellings As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcZoneCount As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodDwelName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodZoneCount As EDSL.Controls.Tree.NodeControls.NodeIntegerTextBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents tsButtonAddDwelling As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents comboAddBy As ToolStripComboBox
    Friend WithEvents tsDeleteDwelling As ToolStripButton
    Friend WithEvents tsButtonDwelExpand As ToolStripButton
    Friend WithEvents tsButtonDwelCollapse As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents ToolStrip2 As ToolStrip
    Friend WithEvents tsButtonZoneExpand As ToolStripButton
    Friend WithEvents tsButtonZoneCollapse As ToolStripButton
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents nodDwelIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nodZonIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents tsButtonAddColdArea As ToolStripButton
End Class
