<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class errForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(errForm))
        Me.lbsumErrWrn = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.Table_errForm = New System.Windows.Forms.TableLayoutPanel()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Table_errForm.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbsumErrWrn
        '
        Me.lbsumErrWrn.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lbsumErrWrn.AutoSize = True
        Me.Table_errForm.SetColumnSpan(Me.lbsumErrWrn, 3)
        Me.lbsumErrWrn.Location = New System.Drawing.Point(3, 8)
        Me.lbsumErrWrn.Name = "lbsumErrWrn"
        Me.lbsumErrWrn.Size = New System.Drawing.Size(141, 13)
        Me.lbsumErrWrn.TabIndex = 9
        Me.lbsumErrWrn.Text = "Summery: error(s)/warning(s)"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Table_errForm.SetColumnSpan(Me.Label2, 3)
        Me.Label2.Location = New System.Drawing.Point(3, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(509, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "The Following error(s)/warning(s) have occured. Check that all of the issues are " &
    "resolved before simulation."
        '
        'buttonOK
        '
        Me.buttonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.buttonOK.Location = New System.Drawing.Point(627, 358)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.buttonOK.Size = New System.Drawing.Size(74, 23)
        Me.buttonOK.TabIndex = 11
        Me.buttonOK.Text = "OK"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'Table_errForm
        '
        Me.Table_errForm.ColumnCount = 3
        Me.Table_errForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 210.0!))
        Me.Table_errForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Table_errForm.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.Table_errForm.Controls.Add(Me.buttonOK, 2, 3)
        Me.Table_errForm.Controls.Add(Me.lbsumErrWrn, 0, 0)
        Me.Table_errForm.Controls.Add(Me.Label2, 0, 1)
        Me.Table_errForm.Controls.Add(Me.TreeView1, 0, 2)
        Me.Table_errForm.Location = New System.Drawing.Point(0, 0)
        Me.Table_errForm.Name = "Table_errForm"
        Me.Table_errForm.RowCount = 4
        Me.Table_errForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.Table_errForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.Table_errForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Table_errForm.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.Table_errForm.Size = New System.Drawing.Size(704, 384)
        Me.Table_errForm.TabIndex = 12
        '
        'TreeView1
        '
        Me.Table_errForm.SetColumnSpan(Me.TreeView1, 3)
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Location = New System.Drawing.Point(3, 63)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(698, 288)
        Me.TreeView1.TabIndex = 12
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "errorgrp.bmp")
        Me.ImageList1.Images.SetKeyName(1, "warninggrp.bmp")
        Me.ImageList1.Images.SetKeyName(2, "error.bmp")
        Me.ImageList1.Images.SetKeyName(3, "warning.bmp")
        Me.ImageList1.Images.SetKeyName(4, "accept.png")
        Me.ImageList1.Images.SetKeyName(5, "errFolder.bmp")
        Me.ImageList1.Images.SetKeyName(6, "wrnFolder.bmp")
        '
        'errForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 384)
        Me.Controls.Add(Me.Table_errForm)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(650, 370)
        Me.Name = "errForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "errForm"
        Me.Table_errForm.ResumeLayout(False)
        Me.Table_errForm.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbsumErrWrn As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents buttonOK As Button
    Friend WithEvents Table_errForm As TableLayoutPanel
    Friend WithEvents TreeView1 As TreeView
    Friend WithEvents ImageList1 As ImageList
End Class
