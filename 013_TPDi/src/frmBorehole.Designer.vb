<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBorehole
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
        Me.tvaBoreholeTypes = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcNumBoreholes = New EDSL.Controls.Tree.TreeColumn()
        Me.tcArrangement = New EDSL.Controls.Tree.TreeColumn()
        Me.tcDistDepthRatio = New EDSL.Controls.Tree.TreeColumn()
        Me.nNumBoreholes = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nArrangement = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nDistDepthRatio = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tlpBoreholes = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpBoreholes.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvaBoreholeTypes
        '
        Me.tvaBoreholeTypes.BackColor = System.Drawing.SystemColors.Window
        Me.tvaBoreholeTypes.Columns.Add(Me.tcNumBoreholes)
        Me.tvaBoreholeTypes.Columns.Add(Me.tcArrangement)
        Me.tvaBoreholeTypes.Columns.Add(Me.tcDistDepthRatio)
        Me.tlpBoreholes.SetColumnSpan(Me.tvaBoreholeTypes, 2)
        Me.tvaBoreholeTypes.DefaultToolTipProvider = Nothing
        Me.tvaBoreholeTypes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaBoreholeTypes.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaBoreholeTypes.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaBoreholeTypes.Location = New System.Drawing.Point(3, 3)
        Me.tvaBoreholeTypes.Model = Nothing
        Me.tvaBoreholeTypes.Name = "tvaBoreholeTypes"
        Me.tvaBoreholeTypes.NodeControls.Add(Me.nNumBoreholes)
        Me.tvaBoreholeTypes.NodeControls.Add(Me.nArrangement)
        Me.tvaBoreholeTypes.NodeControls.Add(Me.nDistDepthRatio)
        Me.tvaBoreholeTypes.SelectedNode = Nothing
        Me.tvaBoreholeTypes.Size = New System.Drawing.Size(470, 516)
        Me.tvaBoreholeTypes.TabIndex = 0
        Me.tvaBoreholeTypes.UseColumns = True
        '
        'tcNumBoreholes
        '
        Me.tcNumBoreholes.Header = "Number of Boreholes"
        Me.tcNumBoreholes.MinColumnWidth = 50
        Me.tcNumBoreholes.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcNumBoreholes.TooltipText = Nothing
        Me.tcNumBoreholes.Width = 120
        '
        'tcArrangement
        '
        Me.tcArrangement.Header = "Arrangement"
        Me.tcArrangement.MinColumnWidth = 50
        Me.tcArrangement.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcArrangement.TooltipText = Nothing
        Me.tcArrangement.Width = 200
        '
        'tcDistDepthRatio
        '
        Me.tcDistDepthRatio.Header = "Separation/Depth"
        Me.tcDistDepthRatio.MinColumnWidth = 50
        Me.tcDistDepthRatio.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDistDepthRatio.TooltipText = Nothing
        Me.tcDistDepthRatio.Width = 120
        '
        'nNumBoreholes
        '
        Me.nNumBoreholes.DataPropertyName = "NumBoreholes"
        Me.nNumBoreholes.EditEnabled = False
        Me.nNumBoreholes.IncrementalSearchEnabled = True
        Me.nNumBoreholes.LeftMargin = 3
        Me.nNumBoreholes.ParentColumn = Me.tcNumBoreholes
        '
        'nArrangement
        '
        Me.nArrangement.DataPropertyName = "Arrangement"
        Me.nArrangement.EditEnabled = False
        Me.nArrangement.IncrementalSearchEnabled = True
        Me.nArrangement.LeftMargin = 3
        Me.nArrangement.ParentColumn = Me.tcArrangement
        '
        'nDistDepthRatio
        '
        Me.nDistDepthRatio.DataPropertyName = "DistDepthRatio"
        Me.nDistDepthRatio.EditEnabled = False
        Me.nDistDepthRatio.IncrementalSearchEnabled = True
        Me.nDistDepthRatio.LeftMargin = 3
        Me.nDistDepthRatio.ParentColumn = Me.tcDistDepthRatio
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnOK.Location = New System.Drawing.Point(403, 525)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(70, 30)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnCancel.Location = New System.Drawing.Point(327, 525)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(70, 30)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'tlpBoreholes
        '
        Me.tlpBoreholes.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpBoreholes.ColumnCount = 2
        Me.tlpBoreholes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBoreholes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpBoreholes.Controls.Add(Me.tvaBoreholeTypes, 0, 0)
        Me.tlpBoreholes.Controls.Add(Me.btnOK, 1, 1)
        Me.tlpBoreholes.Controls.Add(Me.btnCancel, 0, 1)
        Me.tlpBoreholes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpBoreholes.Location = New System.Drawing.Point(0, 0)
        Me.tlpBoreholes.Name = "tlpBoreholes"
        Me.tlpBoreholes.RowCount = 2
        Me.tlpBoreholes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBoreholes.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpBoreholes.Size = New System.Drawing.Size(476, 558)
        Me.tlpBoreholes.TabIndex = 2
        '
        'frmBorehole
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(476, 558)
        Me.ControlBox = False
        Me.Controls.Add(Me.tlpBoreholes)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBorehole"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import borehole values"
        Me.tlpBoreholes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvaBoreholeTypes As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcNumBoreholes As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcArrangement As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcDistDepthRatio As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents nNumBoreholes As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nArrangement As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nDistDepthRatio As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tlpBoreholes As System.Windows.Forms.TableLayoutPanel
End Class
