<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlStoreys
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlStoreys))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsButtonStoreyAdd = New System.Windows.Forms.ToolStripButton()
        Me.tsButtonStoreyDelete = New System.Windows.Forms.ToolStripButton()
        Me.tsStoreyExpand = New System.Windows.Forms.ToolStripButton()
        Me.tsStoreyCollapse = New System.Windows.Forms.ToolStripButton()
        Me.tvaStoreys = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcStorey = New EDSL.Controls.Tree.TreeColumn()
        Me.tcStoreyZoneCount = New EDSL.Controls.Tree.TreeColumn()
        Me.nodeStoreyIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodStoreyName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodStoreyZoneCount = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ToolStrip1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.tvaStoreys, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(421, 299)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsButtonStoreyAdd, Me.tsButtonStoreyDelete, Me.ToolStripSeparator1, Me.tsStoreyExpand, Me.tsStoreyCollapse})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(421, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsButtonStoreyAdd
        '
        Me.tsButtonStoreyAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsButtonStoreyAdd.Image = CType(resources.GetObject("tsButtonStoreyAdd.Image"), System.Drawing.Image)
        Me.tsButtonStoreyAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButtonStoreyAdd.Name = "tsButtonStoreyAdd"
        Me.tsButtonStoreyAdd.Size = New System.Drawing.Size(23, 22)
        Me.tsButtonStoreyAdd.Text = "Add Storey"
        '
        'tsButtonStoreyDelete
        '
        Me.tsButtonStoreyDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsButtonStoreyDelete.Image = CType(resources.GetObject("tsButtonStoreyDelete.Image"), System.Drawing.Image)
        Me.tsButtonStoreyDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButtonStoreyDelete.Name = "tsButtonStoreyDelete"
        Me.tsButtonStoreyDelete.Size = New System.Drawing.Size(23, 22)
        Me.tsButtonStoreyDelete.Text = "Delete Storey"
        '
        'tsStoreyExpand
        '
        Me.tsStoreyExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsStoreyExpand.Image = CType(resources.GetObject("tsStoreyExpand.Image"), System.Drawing.Image)
        Me.tsStoreyExpand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsStoreyExpand.Name = "tsStoreyExpand"
        Me.tsStoreyExpand.Size = New System.Drawing.Size(23, 22)
        Me.tsStoreyExpand.Text = "Expand"
        '
        'tsStoreyCollapse
        '
        Me.tsStoreyCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsStoreyCollapse.Image = CType(resources.GetObject("tsStoreyCollapse.Image"), System.Drawing.Image)
        Me.tsStoreyCollapse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsStoreyCollapse.Name = "tsStoreyCollapse"
        Me.tsStoreyCollapse.Size = New System.Drawing.Size(23, 22)
        Me.tsStoreyCollapse.Text = "Collapse"
        '
        'tvaStoreys
        '
        Me.tvaStoreys.AllowDrop = True
        Me.tvaStoreys.AsyncExpanding = True
        Me.tvaStoreys.BackColor = System.Drawing.SystemColors.Window
        Me.tvaStoreys.Columns.Add(Me.tcStorey)
        Me.tvaStoreys.Columns.Add(Me.tcStoreyZoneCount)
        Me.tvaStoreys.DefaultToolTipProvider = Nothing
        Me.tvaStoreys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaStoreys.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaStoreys.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaStoreys.Location = New System.Drawing.Point(3, 28)
        Me.tvaStoreys.Model = Nothing
        Me.tvaStoreys.Name = "tvaStoreys"
        Me.tvaStoreys.NodeControls.Add(Me.nodeStoreyIcon)
        Me.tvaStoreys.NodeControls.Add(Me.nodStoreyName)
        Me.tvaStoreys.NodeControls.Add(Me.nodStoreyZoneCount)
        Me.tvaStoreys.SelectedNode = Nothing
        Me.tvaStoreys.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.MultiSameParent
        Me.tvaStoreys.Size = New System.Drawing.Size(415, 268)
        Me.tvaStoreys.TabIndex = 0
        Me.tvaStoreys.Text = "Storeys"
        Me.tvaStoreys.UseColumns = True
        '
        'tcStorey
        '
        Me.tcStorey.Header = "Storeys"
        Me.tcStorey.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcStorey.TooltipText = Nothing
        Me.tcStorey.Width = 300
        '
        'tcStoreyZoneCount
        '
        Me.tcStoreyZoneCount.Header = "Zones"
        Me.tcStoreyZoneCount.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcStoreyZoneCount.TooltipText = Nothing
        '
        'nodeStoreyIcon
        '
        Me.nodeStoreyIcon.DataPropertyName = "Image"
        Me.nodeStoreyIcon.LeftMargin = 1
        Me.nodeStoreyIcon.ParentColumn = Me.tcStorey
        '
        'nodStoreyName
        '
        Me.nodStoreyName.DataPropertyName = "Name"
        Me.nodStoreyName.IncrementalSearchEnabled = True
        Me.nodStoreyName.LeftMargin = 3
        Me.nodStoreyName.ParentColumn = Me.tcStorey
        '
        'nodStoreyZoneCount
        '
        Me.nodStoreyZoneCount.DataPropertyName = "ZoneCount"
        Me.nodStoreyZoneCount.IncrementalSearchEnabled = True
        Me.nodStoreyZoneCount.LeftMargin = 3
        Me.nodStoreyZoneCount.ParentColumn = Me.tcStoreyZoneCount
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "iconStorey.png")
        Me.ImageList1.Images.SetKeyName(1, "iconZone.png")
        Me.ImageList1.Images.SetKeyName(2, "iconLiving.png")
        Me.ImageList1.Images.SetKeyName(3, "iconColdArea.png")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'pnlStoreys
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "pnlStoreys"
        Me.Size = New System.Drawing.Size(421, 299)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents tsStoreyExpand As ToolStripButton
    Friend WithEvents tsStoreyCollapse As ToolStripButton
    Friend WithEvents tsButtonStoreyAdd As ToolStripButton
    Friend WithEvents tsButtonStoreyDelete As ToolStripButton
    Friend WithEvents tvaStoreys As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcStorey As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcStoreyZoneCount As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodStoreyName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodStoreyZoneCount As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents nodeStoreyIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
End Class
