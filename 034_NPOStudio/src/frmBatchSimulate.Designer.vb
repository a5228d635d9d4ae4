<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBatchSimulate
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBatchSimulate))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSimulate = New System.Windows.Forms.Button()
        Me.cmbSims = New System.Windows.Forms.ComboBox()
        Me.lblSims = New System.Windows.Forms.Label()
        Me.contextCancel = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CancelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.imgProgGreen = New System.Windows.Forms.ImageList(Me.components)
        Me.imgProgBlu = New System.Windows.Forms.ImageList(Me.components)
        Me.imgProgYel = New System.Windows.Forms.ImageList(Me.components)
        Me.tvwBatchSim = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcolFile = New EDSL.Controls.Tree.TreeColumn()
        Me.tcolStatus = New EDSL.Controls.Tree.TreeColumn()
        Me.tcolProg = New EDSL.Controls.Tree.TreeColumn()
        Me.tnodChk = New EDSL.Controls.Tree.NodeControls.NodeCheckBox()
        Me.tnodIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.tnodFile = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.tnodStatus = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.tndoProgress = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.lblInfo2 = New System.Windows.Forms.Label()
        Me.lblInfo1 = New System.Windows.Forms.Label()
        Me.contextCancel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(715, 239)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 28)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Exit"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSimulate
        '
        Me.btnSimulate.Location = New System.Drawing.Point(607, 239)
        Me.btnSimulate.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSimulate.Name = "btnSimulate"
        Me.btnSimulate.Size = New System.Drawing.Size(100, 28)
        Me.btnSimulate.TabIndex = 4
        Me.btnSimulate.Text = "Simulate"
        Me.btnSimulate.UseVisualStyleBackColor = True
        '
        'cmbSims
        '
        Me.cmbSims.FormattingEnabled = True
        Me.cmbSims.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.cmbSims.Location = New System.Drawing.Point(217, 15)
        Me.cmbSims.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbSims.Name = "cmbSims"
        Me.cmbSims.Size = New System.Drawing.Size(48, 24)
        Me.cmbSims.TabIndex = 5
        '
        'lblSims
        '
        Me.lblSims.AutoSize = True
        Me.lblSims.Location = New System.Drawing.Point(16, 18)
        Me.lblSims.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSims.Name = "lblSims"
        Me.lblSims.Size = New System.Drawing.Size(195, 17)
        Me.lblSims.TabIndex = 6
        Me.lblSims.Text = "No. simultaneous simulations:"
        '
        'contextCancel
        '
        Me.contextCancel.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.contextCancel.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CancelToolStripMenuItem})
        Me.contextCancel.Name = "contextCancel"
        Me.contextCancel.Size = New System.Drawing.Size(127, 30)
        '
        'CancelToolStripMenuItem
        '
        Me.CancelToolStripMenuItem.Image = CType(resources.GetObject("CancelToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CancelToolStripMenuItem.Name = "CancelToolStripMenuItem"
        Me.CancelToolStripMenuItem.Size = New System.Drawing.Size(126, 26)
        Me.CancelToolStripMenuItem.Text = "Cancel"
        '
        'imgProgGreen
        '
        Me.imgProgGreen.ImageStream = CType(resources.GetObject("imgProgGreen.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgProgGreen.TransparentColor = System.Drawing.Color.Transparent
        Me.imgProgGreen.Images.SetKeyName(0, "prog0.png")
        Me.imgProgGreen.Images.SetKeyName(1, "prog1.png")
        Me.imgProgGreen.Images.SetKeyName(2, "prog2.png")
        Me.imgProgGreen.Images.SetKeyName(3, "prog3.png")
        Me.imgProgGreen.Images.SetKeyName(4, "prog4.png")
        Me.imgProgGreen.Images.SetKeyName(5, "prog5.png")
        Me.imgProgGreen.Images.SetKeyName(6, "prog6.png")
        Me.imgProgGreen.Images.SetKeyName(7, "prog7.png")
        Me.imgProgGreen.Images.SetKeyName(8, "prog8.png")
        Me.imgProgGreen.Images.SetKeyName(9, "prog9.png")
        Me.imgProgGreen.Images.SetKeyName(10, "prog10.png")
        Me.imgProgGreen.Images.SetKeyName(11, "prog11.png")
        Me.imgProgGreen.Images.SetKeyName(12, "prog12.png")
        Me.imgProgGreen.Images.SetKeyName(13, "prog13.png")
        Me.imgProgGreen.Images.SetKeyName(14, "prog14.png")
        Me.imgProgGreen.Images.SetKeyName(15, "prog15.png")
        Me.imgProgGreen.Images.SetKeyName(16, "progdone.png")
        '
        'imgProgBlu
        '
        Me.imgProgBlu.ImageStream = CType(resources.GetObject("imgProgBlu.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgProgBlu.TransparentColor = System.Drawing.Color.Transparent
        Me.imgProgBlu.Images.SetKeyName(0, "prog0.png")
        Me.imgProgBlu.Images.SetKeyName(1, "prog1.png")
        Me.imgProgBlu.Images.SetKeyName(2, "prog2.png")
        Me.imgProgBlu.Images.SetKeyName(3, "prog3.png")
        Me.imgProgBlu.Images.SetKeyName(4, "prog4.png")
        Me.imgProgBlu.Images.SetKeyName(5, "prog5.png")
        Me.imgProgBlu.Images.SetKeyName(6, "prog6.png")
        Me.imgProgBlu.Images.SetKeyName(7, "prog7.png")
        Me.imgProgBlu.Images.SetKeyName(8, "prog8.png")
        Me.imgProgBlu.Images.SetKeyName(9, "prog9.png")
        Me.imgProgBlu.Images.SetKeyName(10, "prog10.png")
        Me.imgProgBlu.Images.SetKeyName(11, "prog11.png")
        Me.imgProgBlu.Images.SetKeyName(12, "prog12.png")
        Me.imgProgBlu.Images.SetKeyName(13, "prog13.png")
        Me.imgProgBlu.Images.SetKeyName(14, "prog14.png")
        Me.imgProgBlu.Images.SetKeyName(15, "prog15.png")
        '
        'imgProgYel
        '
        Me.imgProgYel.ImageStream = CType(resources.GetObject("imgProgYel.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgProgYel.TransparentColor = System.Drawing.Color.Transparent
        Me.imgProgYel.Images.SetKeyName(0, "prog0.png")
        Me.imgProgYel.Images.SetKeyName(1, "prog1.png")
        Me.imgProgYel.Images.SetKeyName(2, "prog2.png")
        Me.imgProgYel.Images.SetKeyName(3, "prog3.png")
        Me.imgProgYel.Images.SetKeyName(4, "prog4.png")
        Me.imgProgYel.Images.SetKeyName(5, "prog5.png")
        Me.imgProgYel.Images.SetKeyName(6, "prog6.png")
        Me.imgProgYel.Images.SetKeyName(7, "prog7.png")
        Me.imgProgYel.Images.SetKeyName(8, "prog8.png")
        Me.imgProgYel.Images.SetKeyName(9, "prog9.png")
        Me.imgProgYel.Images.SetKeyName(10, "prog10.png")
        Me.imgProgYel.Images.SetKeyName(11, "prog11.png")
        Me.imgProgYel.Images.SetKeyName(12, "prog12.png")
        Me.imgProgYel.Images.SetKeyName(13, "prog13.png")
        Me.imgProgYel.Images.SetKeyName(14, "prog14.png")
        Me.imgProgYel.Images.SetKeyName(15, "prog15.png")
        '
        'tvwBatchSim
        '
        Me.tvwBatchSim.AutoRowHeight = True
        Me.tvwBatchSim.BackColor = System.Drawing.SystemColors.Window
        Me.tvwBatchSim.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.tvwBatchSim.Columns.Add(Me.tcolFile)
        Me.tvwBatchSim.Columns.Add(Me.tcolStatus)
        Me.tvwBatchSim.Columns.Add(Me.tcolProg)
        Me.tvwBatchSim.DefaultToolTipProvider = Nothing
        Me.tvwBatchSim.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwBatchSim.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvwBatchSim.FullRowSelect = True
        Me.tvwBatchSim.HighlightDropPosition = False
        Me.tvwBatchSim.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.tvwBatchSim.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwBatchSim.Location = New System.Drawing.Point(20, 49)
        Me.tvwBatchSim.Margin = New System.Windows.Forms.Padding(4)
        Me.tvwBatchSim.Model = Nothing
        Me.tvwBatchSim.Name = "tvwBatchSim"
        Me.tvwBatchSim.NodeControls.Add(Me.tnodChk)
        Me.tvwBatchSim.NodeControls.Add(Me.tnodIcon)
        Me.tvwBatchSim.NodeControls.Add(Me.tnodFile)
        Me.tvwBatchSim.NodeControls.Add(Me.tnodStatus)
        Me.tvwBatchSim.NodeControls.Add(Me.tndoProgress)
        Me.tvwBatchSim.RowHeight = 18
        Me.tvwBatchSim.SelectedNode = Nothing
        Me.tvwBatchSim.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwBatchSim.ShowLines = False
        Me.tvwBatchSim.ShowPlusMinus = False
        Me.tvwBatchSim.Size = New System.Drawing.Size(793, 182)
        Me.tvwBatchSim.TabIndex = 10
        Me.tvwBatchSim.Text = "[BatchSim]"
        Me.tvwBatchSim.UseColumns = True
        '
        'tcolFile
        '
        Me.tcolFile.Header = "File"
        Me.tcolFile.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcolFile.TooltipText = Nothing
        Me.tcolFile.Width = 200
        '
        'tcolStatus
        '
        Me.tcolStatus.Header = "Status"
        Me.tcolStatus.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcolStatus.TooltipText = Nothing
        Me.tcolStatus.Width = 175
        '
        'tcolProg
        '
        Me.tcolProg.Header = "Progress"
        Me.tcolProg.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcolProg.TooltipText = Nothing
        Me.tcolProg.Width = 175
        '
        'tnodChk
        '
        Me.tnodChk.DataPropertyName = "DoSimulation"
        Me.tnodChk.LeftMargin = 0
        Me.tnodChk.ParentColumn = Me.tcolFile
        '
        'tnodIcon
        '
        Me.tnodIcon.DataPropertyName = "FileIcon"
        Me.tnodIcon.LeftMargin = 1
        Me.tnodIcon.ParentColumn = Me.tcolFile
        '
        'tnodFile
        '
        Me.tnodFile.DataPropertyName = "FileName"
        Me.tnodFile.EditEnabled = False
        Me.tnodFile.IncrementalSearchEnabled = True
        Me.tnodFile.LeftMargin = 3
        Me.tnodFile.ParentColumn = Me.tcolFile
        Me.tnodFile.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'tnodStatus
        '
        Me.tnodStatus.DataPropertyName = "Status"
        Me.tnodStatus.EditEnabled = False
        Me.tnodStatus.IncrementalSearchEnabled = True
        Me.tnodStatus.LeftMargin = 3
        Me.tnodStatus.ParentColumn = Me.tcolStatus
        Me.tnodStatus.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'tndoProgress
        '
        Me.tndoProgress.DataPropertyName = "Progress"
        Me.tndoProgress.LeftMargin = 1
        Me.tndoProgress.ParentColumn = Me.tcolProg
        '
        'lblInfo2
        '
        Me.lblInfo2.AutoSize = True
        Me.lblInfo2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo2.Location = New System.Drawing.Point(15, 238)
        Me.lblInfo2.Name = "lblInfo2"
        Me.lblInfo2.Size = New System.Drawing.Size(211, 25)
        Me.lblInfo2.TabIndex = 11
        Me.lblInfo2.Text = "TASKS COMPLETED"
        '
        'lblInfo1
        '
        Me.lblInfo1.AutoSize = True
        Me.lblInfo1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo1.Location = New System.Drawing.Point(305, 14)
        Me.lblInfo1.Name = "lblInfo1"
        Me.lblInfo1.Size = New System.Drawing.Size(211, 25)
        Me.lblInfo1.TabIndex = 12
        Me.lblInfo1.Text = "TASKS COMPLETED"
        '
        'frmBatchSimulate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(823, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblInfo1)
        Me.Controls.Add(Me.lblInfo2)
        Me.Controls.Add(Me.tvwBatchSim)
        Me.Controls.Add(Me.lblSims)
        Me.Controls.Add(Me.cmbSims)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSimulate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(841, 315)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(841, 315)
        Me.Name = "frmBatchSimulate"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Batch Simulator"
        Me.TopMost = True
        Me.contextCancel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnCancel As Button
    Friend WithEvents btnSimulate As Button
    Friend WithEvents cmbSims As ComboBox
    Friend WithEvents lblSims As Label
    Friend WithEvents contextCancel As ContextMenuStrip
    Friend WithEvents CancelToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents tvwBatchSim As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcolFile As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcolStatus As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcolProg As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tnodChk As EDSL.Controls.Tree.NodeControls.NodeCheckBox
    Friend WithEvents tnodIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents tnodFile As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tnodStatus As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tndoProgress As EDSL.Controls.Tree.NodeControls.NodeIcon
    Public WithEvents imgProgGreen As ImageList
    Public WithEvents imgProgBlu As ImageList
    Public WithEvents imgProgYel As ImageList
    Friend WithEvents lblInfo2 As Label
    Friend WithEvents lblInfo1 As Label
End Class
