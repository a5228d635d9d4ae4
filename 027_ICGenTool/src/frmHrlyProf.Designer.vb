<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHrlyProf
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHrlyProf))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.NameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr0DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr1DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr2DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr3DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr4DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr5DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr6DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr7DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr8DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr9DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr10DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr11DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr12DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr13DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr14DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr15DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr16DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr17DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr18DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr19DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr20DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr21DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr22DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ValHr23DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.menumenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.btnPurge = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.menumenu.SuspendLayout()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AutoGenerateColumns = False
        Me.DataGridView1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameDataGridViewTextBoxColumn, Me.ValHr0DataGridViewTextBoxColumn, Me.ValHr1DataGridViewTextBoxColumn, Me.ValHr2DataGridViewTextBoxColumn, Me.ValHr3DataGridViewTextBoxColumn, Me.ValHr4DataGridViewTextBoxColumn, Me.ValHr5DataGridViewTextBoxColumn, Me.ValHr6DataGridViewTextBoxColumn, Me.ValHr7DataGridViewTextBoxColumn, Me.ValHr8DataGridViewTextBoxColumn, Me.ValHr9DataGridViewTextBoxColumn, Me.ValHr10DataGridViewTextBoxColumn, Me.ValHr11DataGridViewTextBoxColumn, Me.ValHr12DataGridViewTextBoxColumn, Me.ValHr13DataGridViewTextBoxColumn, Me.ValHr14DataGridViewTextBoxColumn, Me.ValHr15DataGridViewTextBoxColumn, Me.ValHr16DataGridViewTextBoxColumn, Me.ValHr17DataGridViewTextBoxColumn, Me.ValHr18DataGridViewTextBoxColumn, Me.ValHr19DataGridViewTextBoxColumn, Me.ValHr20DataGridViewTextBoxColumn, Me.ValHr21DataGridViewTextBoxColumn, Me.ValHr22DataGridViewTextBoxColumn, Me.ValHr23DataGridViewTextBoxColumn})
        Me.DataGridView1.ContextMenuStrip = Me.menumenu
        Me.DataGridView1.DataSource = Me.BindingSource1
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(3, 3)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(765, 226)
        Me.DataGridView1.TabIndex = 0
        '
        'NameDataGridViewTextBoxColumn
        '
        Me.NameDataGridViewTextBoxColumn.DataPropertyName = "Name"
        Me.NameDataGridViewTextBoxColumn.HeaderText = "Name"
        Me.NameDataGridViewTextBoxColumn.Name = "NameDataGridViewTextBoxColumn"
        '
        'ValHr0DataGridViewTextBoxColumn
        '
        Me.ValHr0DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr0DataGridViewTextBoxColumn.DataPropertyName = "ValHr0"
        Me.ValHr0DataGridViewTextBoxColumn.HeaderText = "0-1"
        Me.ValHr0DataGridViewTextBoxColumn.Name = "ValHr0DataGridViewTextBoxColumn"
        Me.ValHr0DataGridViewTextBoxColumn.Width = 47
        '
        'ValHr1DataGridViewTextBoxColumn
        '
        Me.ValHr1DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr1DataGridViewTextBoxColumn.DataPropertyName = "ValHr1"
        Me.ValHr1DataGridViewTextBoxColumn.HeaderText = "1-2"
        Me.ValHr1DataGridViewTextBoxColumn.Name = "ValHr1DataGridViewTextBoxColumn"
        Me.ValHr1DataGridViewTextBoxColumn.Width = 47
        '
        'ValHr2DataGridViewTextBoxColumn
        '
        Me.ValHr2DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr2DataGridViewTextBoxColumn.DataPropertyName = "ValHr2"
        Me.ValHr2DataGridViewTextBoxColumn.HeaderText = "2-3"
        Me.ValHr2DataGridViewTextBoxColumn.Name = "ValHr2DataGridViewTextBoxColumn"
        Me.ValHr2DataGridViewTextBoxColumn.Width = 47
        '
        'ValHr3DataGridViewTextBoxColumn
        '
        Me.ValHr3DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr3DataGridViewTextBoxColumn.DataPropertyName = "ValHr3"
        Me.ValHr3DataGridViewTextBoxColumn.HeaderText = "3-4"
        Me.ValHr3DataGridViewTextBoxColumn.Name = "ValHr3DataGridViewTextBoxColumn"
        Me.ValHr3DataGridViewTextBoxColumn.Width = 47
        '
        'ValHr4DataGridViewTextBoxColumn
        '
        Me.ValHr4DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr4DataGridViewTextBoxColumn.DataPropertyName = "ValHr4"
        Me.ValHr4DataGridViewTextBoxColumn.HeaderText = "4-5"
        Me.ValHr4DataGridViewTextBoxColumn.Name = "ValHr4DataGridViewTextBoxColumn"
        Me.ValHr4DataGridViewTextBoxColumn.Width = 47
        '
        'ValHr5DataGridViewTextBoxColumn
        '
        Me.ValHr5DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr5DataGridViewTextBoxColumn.DataPropertyName = "ValHr5"
        Me.ValHr5DataGridViewTextBoxColumn.HeaderText = "5-6"
        Me.ValHr5DataGridViewTextBoxColumn.Name = "ValHr5DataGridViewTextBoxColumn"
        Me.ValHr5DataGridViewTextBoxColumn.Width = 47
        '
        'ValHr6DataGridViewTextBoxColumn
        '
        Me.ValHr6DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr6DataGridViewTextBoxColumn.DataPropertyName = "ValHr6"
        Me.ValHr6DataGridViewTextBoxColumn.HeaderText = "6-7"
        Me.ValHr6DataGridViewTextBoxColumn.Name = "ValHr6DataGridViewTextBoxColumn"
        Me.ValHr6DataGridViewTextBoxColumn.Width = 47
        '
        'ValHr7DataGridViewTextBoxColumn
        '
        Me.ValHr7DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr7DataGridViewTextBoxColumn.DataPropertyName = "ValHr7"
        Me.ValHr7DataGridViewTextBoxColumn.HeaderText = "7-8"
        Me.ValHr7DataGridViewTextBoxColumn.Name = "ValHr7DataGridViewTextBoxColumn"
        Me.ValHr7DataGridViewTextBoxColumn.Width = 47
        '
        'ValHr8DataGridViewTextBoxColumn
        '
        Me.ValHr8DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr8DataGridViewTextBoxColumn.DataPropertyName = "ValHr8"
        Me.ValHr8DataGridViewTextBoxColumn.HeaderText = "8-9"
        Me.ValHr8DataGridViewTextBoxColumn.Name = "ValHr8DataGridViewTextBoxColumn"
        Me.ValHr8DataGridViewTextBoxColumn.Width = 47
        '
        'ValHr9DataGridViewTextBoxColumn
        '
        Me.ValHr9DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr9DataGridViewTextBoxColumn.DataPropertyName = "ValHr9"
        Me.ValHr9DataGridViewTextBoxColumn.HeaderText = "9-10"
        Me.ValHr9DataGridViewTextBoxColumn.Name = "ValHr9DataGridViewTextBoxColumn"
        Me.ValHr9DataGridViewTextBoxColumn.Width = 53
        '
        'ValHr10DataGridViewTextBoxColumn
        '
        Me.ValHr10DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr10DataGridViewTextBoxColumn.DataPropertyName = "ValHr10"
        Me.ValHr10DataGridViewTextBoxColumn.HeaderText = "10-11"
        Me.ValHr10DataGridViewTextBoxColumn.Name = "ValHr10DataGridViewTextBoxColumn"
        Me.ValHr10DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr11DataGridViewTextBoxColumn
        '
        Me.ValHr11DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr11DataGridViewTextBoxColumn.DataPropertyName = "ValHr11"
        Me.ValHr11DataGridViewTextBoxColumn.HeaderText = "11-12"
        Me.ValHr11DataGridViewTextBoxColumn.Name = "ValHr11DataGridViewTextBoxColumn"
        Me.ValHr11DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr12DataGridViewTextBoxColumn
        '
        Me.ValHr12DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr12DataGridViewTextBoxColumn.DataPropertyName = "ValHr12"
        Me.ValHr12DataGridViewTextBoxColumn.HeaderText = "12-13"
        Me.ValHr12DataGridViewTextBoxColumn.Name = "ValHr12DataGridViewTextBoxColumn"
        Me.ValHr12DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr13DataGridViewTextBoxColumn
        '
        Me.ValHr13DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr13DataGridViewTextBoxColumn.DataPropertyName = "ValHr13"
        Me.ValHr13DataGridViewTextBoxColumn.HeaderText = "13-14"
        Me.ValHr13DataGridViewTextBoxColumn.Name = "ValHr13DataGridViewTextBoxColumn"
        Me.ValHr13DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr14DataGridViewTextBoxColumn
        '
        Me.ValHr14DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr14DataGridViewTextBoxColumn.DataPropertyName = "ValHr14"
        Me.ValHr14DataGridViewTextBoxColumn.HeaderText = "14-15"
        Me.ValHr14DataGridViewTextBoxColumn.Name = "ValHr14DataGridViewTextBoxColumn"
        Me.ValHr14DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr15DataGridViewTextBoxColumn
        '
        Me.ValHr15DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr15DataGridViewTextBoxColumn.DataPropertyName = "ValHr15"
        Me.ValHr15DataGridViewTextBoxColumn.HeaderText = "15-16"
        Me.ValHr15DataGridViewTextBoxColumn.Name = "ValHr15DataGridViewTextBoxColumn"
        Me.ValHr15DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr16DataGridViewTextBoxColumn
        '
        Me.ValHr16DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr16DataGridViewTextBoxColumn.DataPropertyName = "ValHr16"
        Me.ValHr16DataGridViewTextBoxColumn.HeaderText = "16-17"
        Me.ValHr16DataGridViewTextBoxColumn.Name = "ValHr16DataGridViewTextBoxColumn"
        Me.ValHr16DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr17DataGridViewTextBoxColumn
        '
        Me.ValHr17DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr17DataGridViewTextBoxColumn.DataPropertyName = "ValHr17"
        Me.ValHr17DataGridViewTextBoxColumn.HeaderText = "17-18"
        Me.ValHr17DataGridViewTextBoxColumn.Name = "ValHr17DataGridViewTextBoxColumn"
        Me.ValHr17DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr18DataGridViewTextBoxColumn
        '
        Me.ValHr18DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr18DataGridViewTextBoxColumn.DataPropertyName = "ValHr18"
        Me.ValHr18DataGridViewTextBoxColumn.HeaderText = "18-19"
        Me.ValHr18DataGridViewTextBoxColumn.Name = "ValHr18DataGridViewTextBoxColumn"
        Me.ValHr18DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr19DataGridViewTextBoxColumn
        '
        Me.ValHr19DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr19DataGridViewTextBoxColumn.DataPropertyName = "ValHr19"
        Me.ValHr19DataGridViewTextBoxColumn.HeaderText = "19-20"
        Me.ValHr19DataGridViewTextBoxColumn.Name = "ValHr19DataGridViewTextBoxColumn"
        Me.ValHr19DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr20DataGridViewTextBoxColumn
        '
        Me.ValHr20DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr20DataGridViewTextBoxColumn.DataPropertyName = "ValHr20"
        Me.ValHr20DataGridViewTextBoxColumn.HeaderText = "20-21"
        Me.ValHr20DataGridViewTextBoxColumn.Name = "ValHr20DataGridViewTextBoxColumn"
        Me.ValHr20DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr21DataGridViewTextBoxColumn
        '
        Me.ValHr21DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr21DataGridViewTextBoxColumn.DataPropertyName = "ValHr21"
        Me.ValHr21DataGridViewTextBoxColumn.HeaderText = "21-22"
        Me.ValHr21DataGridViewTextBoxColumn.Name = "ValHr21DataGridViewTextBoxColumn"
        Me.ValHr21DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr22DataGridViewTextBoxColumn
        '
        Me.ValHr22DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr22DataGridViewTextBoxColumn.DataPropertyName = "ValHr22"
        Me.ValHr22DataGridViewTextBoxColumn.HeaderText = "22-23"
        Me.ValHr22DataGridViewTextBoxColumn.Name = "ValHr22DataGridViewTextBoxColumn"
        Me.ValHr22DataGridViewTextBoxColumn.Width = 59
        '
        'ValHr23DataGridViewTextBoxColumn
        '
        Me.ValHr23DataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ValHr23DataGridViewTextBoxColumn.DataPropertyName = "ValHr23"
        Me.ValHr23DataGridViewTextBoxColumn.HeaderText = "23-24"
        Me.ValHr23DataGridViewTextBoxColumn.Name = "ValHr23DataGridViewTextBoxColumn"
        Me.ValHr23DataGridViewTextBoxColumn.Width = 59
        '
        'menumenu
        '
        Me.menumenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyItem, Me.PasteItem})
        Me.menumenu.Name = "menumenu"
        Me.menumenu.Size = New System.Drawing.Size(145, 48)
        '
        'CopyItem
        '
        Me.CopyItem.Name = "CopyItem"
        Me.CopyItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyItem.Size = New System.Drawing.Size(144, 22)
        Me.CopyItem.Text = "Copy"
        '
        'PasteItem
        '
        Me.PasteItem.Name = "PasteItem"
        Me.PasteItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteItem.Size = New System.Drawing.Size(144, 22)
        Me.PasteItem.Text = "Paste"
        '
        'BindingSource1
        '
        Me.BindingSource1.DataSource = GetType(ICGenTool.clsHourlyProfile)
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DataGridView1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(771, 272)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 5
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.btnImport, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnClose, 4, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnSave, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnAdd, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnPurge, 3, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 235)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(765, 34)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnClose.Location = New System.Drawing.Point(651, 3)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 28)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnAdd.Location = New System.Drawing.Point(345, 3)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 28)
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnSave.Location = New System.Drawing.Point(192, 3)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 28)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnImport.Location = New System.Drawing.Point(39, 3)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(75, 28)
        Me.btnImport.TabIndex = 2
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnPurge
        '
        Me.btnPurge.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnPurge.Location = New System.Drawing.Point(485, 3)
        Me.btnPurge.Name = "btnPurge"
        Me.btnPurge.Size = New System.Drawing.Size(100, 28)
        Me.btnPurge.TabIndex = 4
        Me.btnPurge.Text = "Delete Unused"
        Me.btnPurge.UseVisualStyleBackColor = True
        '
        'frmHrlyProf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(771, 272)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmHrlyProf"
        Me.Text = "Edit Hourly Profiles"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.menumenu.ResumeLayout(False)
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BindingSource1 As BindingSource
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents btnAdd As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents NameDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr0DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr1DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr2DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr3DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr4DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr5DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr6DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr7DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr8DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr9DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr10DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr11DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr12DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr13DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr14DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr15DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr16DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr17DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr18DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr19DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr20DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr21DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr22DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents ValHr23DataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents menumenu As ContextMenuStrip
    Friend WithEvents CopyItem As ToolStripMenuItem
    Friend WithEvents PasteItem As ToolStripMenuItem
    Friend WithEvents btnSave As Button
    Friend WithEvents btnImport As Button
    Friend WithEvents dlgOpen As OpenFileDialog
    Friend WithEvents dlgSave As SaveFileDialog
    Friend WithEvents btnPurge As Button
End Class
