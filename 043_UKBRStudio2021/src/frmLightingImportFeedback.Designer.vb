<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmLightingImportFeedback
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLightingImportFeedback))
        Me.tv = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcSeverity = New EDSL.Controls.Tree.TreeColumn()
        Me.tcMessage = New EDSL.Controls.Tree.TreeColumn()
        Me.tcZone = New EDSL.Controls.Tree.TreeColumn()
        Me.ntSeverity = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ntMessage = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ntZone = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.btnContinue = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tv
        '
        Me.tv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tv.BackColor = System.Drawing.SystemColors.Window
        Me.tv.Columns.Add(Me.tcSeverity)
        Me.tv.Columns.Add(Me.tcMessage)
        Me.tv.Columns.Add(Me.tcZone)
        Me.tv.DefaultToolTipProvider = Nothing
        Me.tv.DragDropMarkColor = System.Drawing.Color.Black
        Me.tv.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tv.Location = New System.Drawing.Point(12, 12)
        Me.tv.Model = Nothing
        Me.tv.Name = "tv"
        Me.tv.NodeControls.Add(Me.ntSeverity)
        Me.tv.NodeControls.Add(Me.ntMessage)
        Me.tv.NodeControls.Add(Me.ntZone)
        Me.tv.SelectedNode = Nothing
        Me.tv.Size = New System.Drawing.Size(592, 371)
        Me.tv.TabIndex = 0
        Me.tv.Text = "Lighting Import Report"
        Me.tv.UseColumns = True
        '
        'tcSeverity
        '
        Me.tcSeverity.Header = "Type"
        Me.tcSeverity.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcSeverity.TooltipText = Nothing
        Me.tcSeverity.Width = 100
        '
        'tcMessage
        '
        Me.tcMessage.Header = "Message"
        Me.tcMessage.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcMessage.TooltipText = Nothing
        Me.tcMessage.Width = 500
        '
        'tcZone
        '
        Me.tcZone.Header = "Zone"
        Me.tcZone.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcZone.TooltipText = Nothing
        Me.tcZone.Width = 100
        '
        'ntSeverity
        '
        Me.ntSeverity.DataPropertyName = "Severity"
        Me.ntSeverity.IncrementalSearchEnabled = True
        Me.ntSeverity.LeftMargin = 3
        Me.ntSeverity.ParentColumn = Me.tcSeverity
        '
        'ntMessage
        '
        Me.ntMessage.DataPropertyName = "Message"
        Me.ntMessage.IncrementalSearchEnabled = True
        Me.ntMessage.LeftMargin = 3
        Me.ntMessage.ParentColumn = Me.tcMessage
        '
        'ntZone
        '
        Me.ntZone.DataPropertyName = "Zone"
        Me.ntZone.IncrementalSearchEnabled = True
        Me.ntZone.LeftMargin = 3
        Me.ntZone.ParentColumn = Me.tcZone
        '
        'btnContinue
        '
        Me.btnContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnContinue.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnContinue.Location = New System.Drawing.Point(529, 389)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(75, 23)
        Me.btnContinue.TabIndex = 1
        Me.btnContinue.Text = "Continue"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'frmLightingImportFeedback
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(616, 416)
        Me.Controls.Add(Me.btnContinue)
        Me.Controls.Add(Me.tv)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmLightingImportFeedback"
        Me.Text = "Lighting Import Report"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tv As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcSeverity As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcMessage As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcZone As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents ntSeverity As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents ntMessage As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents ntZone As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents btnContinue As Button
End Class
