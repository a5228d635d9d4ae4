<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlReports
    Inherits pnlBase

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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tvwReports = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcReport = New EDSL.Controls.Tree.TreeColumn()
        Me.nodeReportCondition = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.rpvReports = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbCores = New System.Windows.Forms.ComboBox()
        Me.lblTasks = New System.Windows.Forms.Label()
        Me.btnExportReports = New System.Windows.Forms.Button()
        Me.radExcel = New System.Windows.Forms.RadioButton()
        Me.radPDF = New System.Windows.Forms.RadioButton()
        Me.lblReportFormat = New System.Windows.Forms.Label()
        Me.btnCancelExport = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.tvwReports, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.rpvReports, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ProgressBar1, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(712, 519)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'tvwReports
        '
        Me.tvwReports.BackColor = System.Drawing.SystemColors.Window
        Me.tvwReports.Columns.Add(Me.tcReport)
        Me.TableLayoutPanel1.SetColumnSpan(Me.tvwReports, 2)
        Me.tvwReports.DefaultToolTipProvider = Nothing
        Me.tvwReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwReports.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwReports.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwReports.Location = New System.Drawing.Point(3, 3)
        Me.tvwReports.Model = Nothing
        Me.tvwReports.Name = "tvwReports"
        Me.tvwReports.NodeControls.Add(Me.nodeReportCondition)
        Me.TableLayoutPanel1.SetRowSpan(Me.tvwReports, 2)
        Me.tvwReports.SelectedNode = Nothing
        Me.tvwReports.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvwReports.Size = New System.Drawing.Size(294, 403)
        Me.tvwReports.TabIndex = 0
        Me.tvwReports.Text = "TreeViewAdv1"
        Me.tvwReports.UseColumns = True
        '
        'tcReport
        '
        Me.tcReport.Header = "Report"
        Me.tcReport.MinColumnWidth = 100
        Me.tcReport.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcReport.TooltipText = Nothing
        Me.tcReport.Width = 285
        '
        'nodeReportCondition
        '
        Me.nodeReportCondition.DataPropertyName = "ReportConditionName"
        Me.nodeReportCondition.IncrementalSearchEnabled = True
        Me.nodeReportCondition.LeftMargin = 3
        Me.nodeReportCondition.ParentColumn = Me.tcReport
        Me.nodeReportCondition.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'rpvReports
        '
        Me.rpvReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rpvReports.Location = New System.Drawing.Point(303, 53)
        Me.rpvReports.Name = "rpvReports"
        Me.TableLayoutPanel1.SetRowSpan(Me.rpvReports, 3)
        Me.rpvReports.ServerReport.BearerToken = Nothing
        Me.rpvReports.Size = New System.Drawing.Size(406, 463)
        Me.rpvReports.TabIndex = 1
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ProgressBar1.Location = New System.Drawing.Point(303, 3)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(406, 44)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 2
        '
        'GroupBox1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.GroupBox1, 2)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(3, 412)
        Me.GroupBox1.Name = "GroupBox1"
        Me.TableLayoutPanel1.SetRowSpan(Me.GroupBox1, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(294, 104)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Export Reports"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmbCores, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblTasks, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnExportReports, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.radExcel, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.radPDF, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblReportFormat, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnCancelExport, 1, 2)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(288, 85)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'cmbCores
        '
        Me.cmbCores.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TableLayoutPanel2.SetColumnSpan(Me.cmbCores, 2)
        Me.cmbCores.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCores.FormattingEnabled = True
        Me.cmbCores.Location = New System.Drawing.Point(153, 28)
        Me.cmbCores.Name = "cmbCores"
        Me.cmbCores.Size = New System.Drawing.Size(80, 21)
        Me.cmbCores.TabIndex = 7
        '
        'lblTasks
        '
        Me.lblTasks.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblTasks.AutoSize = True
        Me.lblTasks.Location = New System.Drawing.Point(16, 31)
        Me.lblTasks.Name = "lblTasks"
        Me.lblTasks.Size = New System.Drawing.Size(131, 13)
        Me.lblTasks.TabIndex = 6
        Me.lblTasks.Text = "Max. Simultaneous Tasks:"
        Me.lblTasks.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnExportReports
        '
        Me.btnExportReports.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnExportReports.Location = New System.Drawing.Point(3, 56)
        Me.btnExportReports.Name = "btnExportReports"
        Me.btnExportReports.Size = New System.Drawing.Size(144, 23)
        Me.btnExportReports.TabIndex = 5
        Me.btnExportReports.Text = "Export Selected Reports"
        Me.btnExportReports.UseVisualStyleBackColor = True
        '
        'radExcel
        '
        Me.radExcel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.radExcel.AutoSize = True
        Me.radExcel.Location = New System.Drawing.Point(223, 4)
        Me.radExcel.Name = "radExcel"
        Me.radExcel.Size = New System.Drawing.Size(51, 17)
        Me.radExcel.TabIndex = 4
        Me.radExcel.Text = "Excel"
        Me.radExcel.UseVisualStyleBackColor = True
        '
        'radPDF
        '
        Me.radPDF.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.radPDF.AutoSize = True
        Me.radPDF.Checked = True
        Me.radPDF.Location = New System.Drawing.Point(157, 4)
        Me.radPDF.Name = "radPDF"
        Me.radPDF.Size = New System.Drawing.Size(46, 17)
        Me.radPDF.TabIndex = 3
        Me.radPDF.TabStop = True
        Me.radPDF.Text = "PDF"
        Me.radPDF.UseVisualStyleBackColor = True
        '
        'lblReportFormat
        '
        Me.lblReportFormat.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblReportFormat.AutoSize = True
        Me.lblReportFormat.Location = New System.Drawing.Point(70, 6)
        Me.lblReportFormat.Name = "lblReportFormat"
        Me.lblReportFormat.Size = New System.Drawing.Size(77, 13)
        Me.lblReportFormat.TabIndex = 8
        Me.lblReportFormat.Text = "Report Format:"
        Me.lblReportFormat.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnCancelExport
        '
        Me.btnCancelExport.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TableLayoutPanel2.SetColumnSpan(Me.btnCancelExport, 2)
        Me.btnCancelExport.Location = New System.Drawing.Point(153, 56)
        Me.btnCancelExport.Name = "btnCancelExport"
        Me.btnCancelExport.Size = New System.Drawing.Size(132, 23)
        Me.btnCancelExport.TabIndex = 9
        Me.btnCancelExport.Text = "Cancel Export"
        Me.btnCancelExport.UseVisualStyleBackColor = True
        '
        'pnlReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "pnlReports"
        Me.Size = New System.Drawing.Size(712, 519)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents tvwReports As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents rpvReports As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents tcReport As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodeReportCondition As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents radPDF As RadioButton
    Friend WithEvents radExcel As RadioButton
    Friend WithEvents btnExportReports As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents cmbCores As ComboBox
    Friend WithEvents lblTasks As Label
    Friend WithEvents lblReportFormat As Label
    Friend WithEvents btnCancelExport As Button
End Class
