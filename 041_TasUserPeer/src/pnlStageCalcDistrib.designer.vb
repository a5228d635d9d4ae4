<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlStageCalcDistrib
    Inherits TasUserPeer.pnlStageCalcBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlStageCalcDistrib))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pbPerformingCalcs = New System.Windows.Forms.PictureBox()
        Me.lblPerform = New System.Windows.Forms.Label()
        Me.pbarSendingJobs = New System.Windows.Forms.ProgressBar()
        Me.pbSendingJobs = New System.Windows.Forms.PictureBox()
        Me.pbarPerformingCalcs = New System.Windows.Forms.ProgressBar()
        Me.pbarInterpolating = New System.Windows.Forms.ProgressBar()
        Me.pbCollatingResults = New System.Windows.Forms.PictureBox()
        Me.tvaWorkers = New EDSL.Controls.Tree.TreeViewAdv()
        Me.TaskName = New EDSL.Controls.Tree.TreeColumn()
        Me.Stat = New EDSL.Controls.Tree.TreeColumn()
        Me.Pending = New EDSL.Controls.Tree.TreeColumn()
        Me.Prog = New EDSL.Controls.Tree.TreeColumn()
        Me.niIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.ndName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ndProgress = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.Progress = New EDSL.Controls.Tree.NodeControls.NodeStateIcon()
        Me.ProgressText = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ndPendingJobs = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ndStatus = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.btnRecover = New System.Windows.Forms.Button()
        Me.lblPendingQueueSize = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.chkbxNewWorkerAutoInclude = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnAbort = New System.Windows.Forms.Button()
        Me.imgProgGreen = New System.Windows.Forms.ImageList(Me.components)
        Me.imglstIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.imglstNodeIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.tvaRightClick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.itmExpand = New System.Windows.Forms.ToolStripMenuItem()
        Me.itmCollapse = New System.Windows.Forms.ToolStripMenuItem()
        Me.itmInclude = New System.Windows.Forms.ToolStripMenuItem()
        Me.itmExclude = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.pbPerformingCalcs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbSendingJobs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbCollatingResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tvaRightClick.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 51.06035!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 48.93965!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 5, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 5, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.pbPerformingCalcs, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPerform, 5, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.pbarSendingJobs, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.pbSendingJobs, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.pbarPerformingCalcs, 4, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.pbarInterpolating, 4, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.pbCollatingResults, 3, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.tvaWorkers, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnRecover, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPendingQueueSize, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStatus, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.btnRun, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkbxNewWorkerAutoInclude, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAbort, 2, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(666, 409)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(528, 389)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(135, 13)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Gathering Results"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(528, 363)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(135, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Performing Calculations"
        '
        'pbPerformingCalcs
        '
        Me.pbPerformingCalcs.Image = CType(resources.GetObject("pbPerformingCalcs.Image"), System.Drawing.Image)
        Me.pbPerformingCalcs.Location = New System.Drawing.Point(355, 360)
        Me.pbPerformingCalcs.Name = "pbPerformingCalcs"
        Me.pbPerformingCalcs.Size = New System.Drawing.Size(16, 16)
        Me.pbPerformingCalcs.TabIndex = 24
        Me.pbPerformingCalcs.TabStop = False
        '
        'lblPerform
        '
        Me.lblPerform.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPerform.AutoSize = True
        Me.lblPerform.Location = New System.Drawing.Point(528, 331)
        Me.lblPerform.Name = "lblPerform"
        Me.lblPerform.Size = New System.Drawing.Size(135, 26)
        Me.lblPerform.TabIndex = 22
        Me.lblPerform.Text = "Creating Jobs"
        Me.lblPerform.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pbarSendingJobs
        '
        Me.pbarSendingJobs.Location = New System.Drawing.Point(378, 334)
        Me.pbarSendingJobs.Name = "pbarSendingJobs"
        Me.pbarSendingJobs.Size = New System.Drawing.Size(144, 16)
        Me.pbarSendingJobs.TabIndex = 9
        '
        'pbSendingJobs
        '
        Me.pbSendingJobs.Image = CType(resources.GetObject("pbSendingJobs.Image"), System.Drawing.Image)
        Me.pbSendingJobs.Location = New System.Drawing.Point(355, 334)
        Me.pbSendingJobs.Name = "pbSendingJobs"
        Me.pbSendingJobs.Size = New System.Drawing.Size(16, 16)
        Me.pbSendingJobs.TabIndex = 24
        Me.pbSendingJobs.TabStop = False
        '
        'pbarPerformingCalcs
        '
        Me.pbarPerformingCalcs.Location = New System.Drawing.Point(378, 360)
        Me.pbarPerformingCalcs.Name = "pbarPerformingCalcs"
        Me.pbarPerformingCalcs.Size = New System.Drawing.Size(144, 16)
        Me.pbarPerformingCalcs.TabIndex = 9
        '
        'pbarInterpolating
        '
        Me.pbarInterpolating.Location = New System.Drawing.Point(378, 386)
        Me.pbarInterpolating.Name = "pbarInterpolating"
        Me.pbarInterpolating.Size = New System.Drawing.Size(144, 16)
        Me.pbarInterpolating.TabIndex = 9
        '
        'pbCollatingResults
        '
        Me.pbCollatingResults.Image = CType(resources.GetObject("pbCollatingResults.Image"), System.Drawing.Image)
        Me.pbCollatingResults.Location = New System.Drawing.Point(355, 386)
        Me.pbCollatingResults.Name = "pbCollatingResults"
        Me.pbCollatingResults.Size = New System.Drawing.Size(16, 16)
        Me.pbCollatingResults.TabIndex = 24
        Me.pbCollatingResults.TabStop = False
        '
        'tvaWorkers
        '
        Me.tvaWorkers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvaWorkers.BackColor = System.Drawing.SystemColors.Window
        Me.tvaWorkers.Columns.Add(Me.TaskName)
        Me.tvaWorkers.Columns.Add(Me.Stat)
        Me.tvaWorkers.Columns.Add(Me.Pending)
        Me.tvaWorkers.Columns.Add(Me.Prog)
        Me.TableLayoutPanel1.SetColumnSpan(Me.tvaWorkers, 8)
        Me.tvaWorkers.DefaultToolTipProvider = Nothing
        Me.tvaWorkers.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaWorkers.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaWorkers.Location = New System.Drawing.Point(3, 3)
        Me.tvaWorkers.Model = Nothing
        Me.tvaWorkers.Name = "tvaWorkers"
        Me.tvaWorkers.NodeControls.Add(Me.niIcon)
        Me.tvaWorkers.NodeControls.Add(Me.ndName)
        Me.tvaWorkers.NodeControls.Add(Me.ndProgress)
        Me.tvaWorkers.NodeControls.Add(Me.Progress)
        Me.tvaWorkers.NodeControls.Add(Me.ProgressText)
        Me.tvaWorkers.NodeControls.Add(Me.ndPendingJobs)
        Me.tvaWorkers.NodeControls.Add(Me.ndStatus)
        Me.tvaWorkers.SelectedNode = Nothing
        Me.tvaWorkers.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaWorkers.Size = New System.Drawing.Size(660, 325)
        Me.tvaWorkers.TabIndex = 12
        Me.tvaWorkers.Text = "TreeViewAdv1"
        Me.tvaWorkers.UseColumns = True
        '
        'TaskName
        '
        Me.TaskName.Header = "Task"
        Me.TaskName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TaskName.TooltipText = Nothing
        Me.TaskName.Width = 200
        '
        'Stat
        '
        Me.Stat.Header = "State"
        Me.Stat.Sortable = True
        Me.Stat.SortOrder = System.Windows.Forms.SortOrder.None
        Me.Stat.TooltipText = Nothing
        Me.Stat.Width = 110
        '
        'Pending
        '
        Me.Pending.Header = "Pending Jobs"
        Me.Pending.Sortable = True
        Me.Pending.SortOrder = System.Windows.Forms.SortOrder.None
        Me.Pending.TooltipText = Nothing
        Me.Pending.Width = 80
        '
        'Prog
        '
        Me.Prog.Header = "Progress"
        Me.Prog.SortOrder = System.Windows.Forms.SortOrder.None
        Me.Prog.TooltipText = Nothing
        Me.Prog.Width = 170
        '
        'niIcon
        '
        Me.niIcon.DataPropertyName = "myIcon"
        Me.niIcon.LeftMargin = 1
        Me.niIcon.ParentColumn = Me.TaskName
        '
        'ndName
        '
        Me.ndName.DataPropertyName = "Name"
        Me.ndName.EditEnabled = False
        Me.ndName.IncrementalSearchEnabled = True
        Me.ndName.LeftMargin = 3
        Me.ndName.ParentColumn = Me.TaskName
        Me.ndName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'ndProgress
        '
        Me.ndProgress.DataPropertyName = "Progress"
        Me.ndProgress.EditEnabled = False
        Me.ndProgress.IncrementalSearchEnabled = True
        Me.ndProgress.LeftMargin = 3
        Me.ndProgress.ParentColumn = Nothing
        Me.ndProgress.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'Progress
        '
        Me.Progress.DataPropertyName = "Progress"
        Me.Progress.LeftMargin = 1
        Me.Progress.ParentColumn = Me.Prog
        '
        'ProgressText
        '
        Me.ProgressText.DataPropertyName = "ProgressText"
        Me.ProgressText.EditEnabled = False
        Me.ProgressText.IncrementalSearchEnabled = True
        Me.ProgressText.LeftMargin = 3
        Me.ProgressText.ParentColumn = Me.Prog
        Me.ProgressText.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'ndPendingJobs
        '
        Me.ndPendingJobs.DataPropertyName = "PendingJobs"
        Me.ndPendingJobs.EditEnabled = False
        Me.ndPendingJobs.IncrementalSearchEnabled = True
        Me.ndPendingJobs.LeftMargin = 3
        Me.ndPendingJobs.ParentColumn = Me.Pending
        Me.ndPendingJobs.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'ndStatus
        '
        Me.ndStatus.DataPropertyName = "Status"
        Me.ndStatus.EditEnabled = False
        Me.ndStatus.IncrementalSearchEnabled = True
        Me.ndStatus.LeftMargin = 3
        Me.ndStatus.ParentColumn = Me.Stat
        Me.ndStatus.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'btnRecover
        '
        Me.btnRecover.Location = New System.Drawing.Point(121, 386)
        Me.btnRecover.Name = "btnRecover"
        Me.btnRecover.Size = New System.Drawing.Size(66, 20)
        Me.btnRecover.TabIndex = 9
        Me.btnRecover.Text = "Recover"
        Me.btnRecover.UseVisualStyleBackColor = True
        Me.btnRecover.Visible = False
        '
        'lblPendingQueueSize
        '
        Me.lblPendingQueueSize.AutoSize = True
        Me.lblPendingQueueSize.Location = New System.Drawing.Point(235, 331)
        Me.lblPendingQueueSize.Name = "lblPendingQueueSize"
        Me.lblPendingQueueSize.Size = New System.Drawing.Size(51, 13)
        Me.lblPendingQueueSize.TabIndex = 25
        Me.lblPendingQueueSize.Text = "Queue: 0"
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(3, 383)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(112, 26)
        Me.lblStatus.TabIndex = 15
        Me.lblStatus.Text = "Status (hidden)"
        Me.lblStatus.Visible = False
        '
        'btnRun
        '
        Me.btnRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnRun.Location = New System.Drawing.Point(121, 360)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(66, 20)
        Me.btnRun.TabIndex = 4
        Me.btnRun.Text = "Run"
        Me.btnRun.UseVisualStyleBackColor = True
        Me.btnRun.Visible = False
        '
        'chkbxNewWorkerAutoInclude
        '
        Me.chkbxNewWorkerAutoInclude.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.chkbxNewWorkerAutoInclude, 2)
        Me.chkbxNewWorkerAutoInclude.Enabled = False
        Me.chkbxNewWorkerAutoInclude.Location = New System.Drawing.Point(3, 334)
        Me.chkbxNewWorkerAutoInclude.Name = "chkbxNewWorkerAutoInclude"
        Me.chkbxNewWorkerAutoInclude.Size = New System.Drawing.Size(194, 17)
        Me.chkbxNewWorkerAutoInclude.TabIndex = 26
        Me.chkbxNewWorkerAutoInclude.Text = "Automatically Include New Workers"
        Me.chkbxNewWorkerAutoInclude.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(3, 360)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(66, 20)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Retry"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'btnAbort
        '
        Me.btnAbort.Enabled = False
        Me.btnAbort.Location = New System.Drawing.Point(235, 360)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(66, 20)
        Me.btnAbort.TabIndex = 6
        Me.btnAbort.Text = "Abort"
        Me.btnAbort.UseVisualStyleBackColor = True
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
        'imglstIcons
        '
        Me.imglstIcons.ImageStream = CType(resources.GetObject("imglstIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.imglstIcons.Images.SetKeyName(0, "pending.png")
        Me.imglstIcons.Images.SetKeyName(1, "accept.png")
        Me.imglstIcons.Images.SetKeyName(2, "exclamation.png")
        '
        'imglstNodeIcons
        '
        Me.imglstNodeIcons.ImageStream = CType(resources.GetObject("imglstNodeIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglstNodeIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.imglstNodeIcons.Images.SetKeyName(0, "computer.png")
        Me.imglstNodeIcons.Images.SetKeyName(1, "cog.png")
        Me.imglstNodeIcons.Images.SetKeyName(2, "cog_delete.png")
        Me.imglstNodeIcons.Images.SetKeyName(3, "computer_key.png")
        Me.imglstNodeIcons.Images.SetKeyName(4, "exclamation.png")
        Me.imglstNodeIcons.Images.SetKeyName(5, "computer_edit.png")
        Me.imglstNodeIcons.Images.SetKeyName(6, "computer_delete.png")
        Me.imglstNodeIcons.Images.SetKeyName(7, "computer add.ico")
        Me.imglstNodeIcons.Images.SetKeyName(8, "cog add.ico")
        '
        'tvaRightClick
        '
        Me.tvaRightClick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itmExpand, Me.itmCollapse, Me.itmInclude, Me.itmExclude})
        Me.tvaRightClick.Name = "tvaRightClick"
        Me.tvaRightClick.Size = New System.Drawing.Size(120, 92)
        '
        'itmExpand
        '
        Me.itmExpand.Image = CType(resources.GetObject("itmExpand.Image"), System.Drawing.Image)
        Me.itmExpand.Name = "itmExpand"
        Me.itmExpand.Size = New System.Drawing.Size(119, 22)
        Me.itmExpand.Text = "Expand"
        '
        'itmCollapse
        '
        Me.itmCollapse.Image = CType(resources.GetObject("itmCollapse.Image"), System.Drawing.Image)
        Me.itmCollapse.Name = "itmCollapse"
        Me.itmCollapse.Size = New System.Drawing.Size(119, 22)
        Me.itmCollapse.Text = "Collapse"
        '
        'itmInclude
        '
        Me.itmInclude.Image = CType(resources.GetObject("itmInclude.Image"), System.Drawing.Image)
        Me.itmInclude.Name = "itmInclude"
        Me.itmInclude.Size = New System.Drawing.Size(119, 22)
        Me.itmInclude.Text = "Include"
        '
        'itmExclude
        '
        Me.itmExclude.Image = CType(resources.GetObject("itmExclude.Image"), System.Drawing.Image)
        Me.itmExclude.Name = "itmExclude"
        Me.itmExclude.Size = New System.Drawing.Size(119, 22)
        Me.itmExclude.Text = "Exclude"
        '
        'pnlStageCalc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "pnlStageCalc"
        Me.Size = New System.Drawing.Size(666, 409)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.pbPerformingCalcs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbSendingJobs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbCollatingResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tvaRightClick.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TaskName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents Prog As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents Pending As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents Stat As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents ndName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents ndProgress As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents ndPendingJobs As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents ndStatus As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents imgProgGreen As ImageList
    Friend WithEvents Progress As EDSL.Controls.Tree.NodeControls.NodeStateIcon
    Friend WithEvents ProgressText As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents imglstIcons As ImageList
    Friend WithEvents niIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents imglstNodeIcons As ImageList
    Friend WithEvents tvaRightClick As ContextMenuStrip
    Friend WithEvents itmExpand As ToolStripMenuItem
    Friend WithEvents itmCollapse As ToolStripMenuItem
    Friend WithEvents itmInclude As ToolStripMenuItem
    Friend WithEvents itmExclude As ToolStripMenuItem
    Friend WithEvents btnRun As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents btnRecover As Button
    Friend WithEvents btnAbort As Button
    Friend WithEvents pbSendingJobs As PictureBox
    Friend WithEvents pbCollatingResults As PictureBox
    Friend WithEvents pbPerformingCalcs As PictureBox
    Friend WithEvents pbarInterpolating As ProgressBar
    Friend WithEvents pbarSendingJobs As ProgressBar
    Friend WithEvents pbarPerformingCalcs As ProgressBar
    Friend WithEvents lblStatus As Label
    Friend WithEvents tvaWorkers As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents Label3 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents lblPerform As Label
    Friend WithEvents lblPendingQueueSize As Label
    Friend WithEvents chkbxNewWorkerAutoInclude As CheckBox
End Class
