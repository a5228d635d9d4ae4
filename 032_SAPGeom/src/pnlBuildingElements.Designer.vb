<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlBuildingElements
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
        Me.dgvBE = New System.Windows.Forms.DataGridView()
        Me.BindingSourceBEKeys = New System.Windows.Forms.BindingSource(Me.components)
        Me.colBEName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBEType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colZero = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.dgvBE, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSourceBEKeys, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvBE
        '
        Me.dgvBE.AutoGenerateColumns = False
        Me.dgvBE.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvBE.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colBEName, Me.colBEType, Me.colZero})
        Me.dgvBE.DataSource = Me.BindingSourceBEKeys
        Me.dgvBE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvBE.Location = New System.Drawing.Point(0, 0)
        Me.dgvBE.Margin = New System.Windows.Forms.Padding(4)
        Me.dgvBE.Name = "dgvBE"
        Me.dgvBE.Size = New System.Drawing.Size(667, 615)
        Me.dgvBE.TabIndex = 0
        '
        'colBEName
        '
        Me.colBEName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colBEName.DataPropertyName = "Name"
        Me.colBEName.HeaderText = "Name"
        Me.colBEName.Name = "colBEName"
        Me.colBEName.ReadOnly = True
        '
        'colBEType
        '
        Me.colBEType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colBEType.DataPropertyName = "SAPTypeDisplay"
        Me.colBEType.HeaderText = "Type"
        Me.colBEType.Items.AddRange(New Object() {"None Selected", "Floor", "Roof", "Roof Window", "Semi-Glazed Door", "Solid Door", "Wall", "Wall (room in roof)", "Ceiling (room in roof)", "Window", "Window (no sill)", "Ignore Element"})
        Me.colBEType.Name = "colBEType"
        '
        'colZero
        '
        Me.colZero.DataPropertyName = "Zero"
        Me.colZero.HeaderText = "Zero*"
        Me.colZero.Name = "colZero"
        Me.colZero.Width = 50
        '
        'pnlBuildingElements
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dgvBE)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "pnlBuildingElements"
        Me.Size = New System.Drawing.Size(667, 615)
        CType(Me.dgvBE, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSourceBEKeys, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dgvBE As DataGridView
    Friend WithEvents BindingSourceBEKeys As BindingSource
    Friend WithEvents colBEName As DataGridViewTextBoxColumn
    Friend WithEvents colBEType As DataGridViewComboBoxColumn
    Friend WithEvents colZero As DataGridViewCheckBoxColumn
End Class
