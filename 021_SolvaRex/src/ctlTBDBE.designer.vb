<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlTBDBE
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlTBDBE))
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.BuildingElements = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.BEColour = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ConstructionName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SetUpStatus = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.tbdBEImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.Table_TBDBE = New System.Windows.Forms.TableLayoutPanel()
        Me.buttonConSel = New System.Windows.Forms.Button()
        Me.Table_TBDBE.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.BuildingElements, Me.BEColour, Me.ConstructionName, Me.SetUpStatus})
        Me.Table_TBDBE.SetColumnSpan(Me.ListView1, 2)
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(3, 3)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(614, 384)
        Me.ListView1.SmallImageList = Me.tbdBEImageList
        Me.ListView1.StateImageList = Me.tbdBEImageList
        Me.ListView1.TabIndex = 41
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'BuildingElements
        '
        Me.BuildingElements.Text = "Building Elements"
        Me.BuildingElements.Width = 150
        '
        'BEColour
        '
        Me.BEColour.Text = "Thickness/Colour"
        Me.BEColour.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.BEColour.Width = 100
        '
        'ConstructionName
        '
        Me.ConstructionName.Text = "Construction Name"
        Me.ConstructionName.Width = 110
        '
        'SetUpStatus
        '
        Me.SetUpStatus.Text = "Status"
        Me.SetUpStatus.Width = 170
        '
        'tbdBEImageList
        '
        Me.tbdBEImageList.ImageStream = CType(resources.GetObject("tbdBEImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.tbdBEImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.tbdBEImageList.Images.SetKeyName(0, "tbdBElv")
        Me.tbdBEImageList.Images.SetKeyName(1, "pcmBElv")
        '
        'Table_TBDBE
        '
        Me.Table_TBDBE.ColumnCount = 2
        Me.Table_TBDBE.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Table_TBDBE.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.Table_TBDBE.Controls.Add(Me.ListView1, 0, 0)
        Me.Table_TBDBE.Controls.Add(Me.buttonConSel, 1, 1)
        Me.Table_TBDBE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Table_TBDBE.Location = New System.Drawing.Point(0, 0)
        Me.Table_TBDBE.Name = "Table_TBDBE"
        Me.Table_TBDBE.RowCount = 2
        Me.Table_TBDBE.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Table_TBDBE.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.Table_TBDBE.Size = New System.Drawing.Size(620, 420)
        Me.Table_TBDBE.TabIndex = 42
        '
        'buttonConSel
        '
        Me.buttonConSel.Enabled = False
        Me.buttonConSel.Image = My.Resources.Resources.brick_add
        Me.buttonConSel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.buttonConSel.Location = New System.Drawing.Point(517, 393)
        Me.buttonConSel.Name = "buttonConSel"
        Me.buttonConSel.Size = New System.Drawing.Size(100, 24)
        Me.buttonConSel.TabIndex = 37
        Me.buttonConSel.Text = "     Add Selection"
        Me.buttonConSel.UseVisualStyleBackColor = True
        '
        'ctlTBDBE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Table_TBDBE)
        Me.Name = "ctlTBDBE"
        Me.Size = New System.Drawing.Size(620, 420)
        Me.Table_TBDBE.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents buttonConSel As Button
    Friend WithEvents ListView1 As ListView
    Friend WithEvents BuildingElements As ColumnHeader
    Friend WithEvents BEColour As ColumnHeader
    Friend WithEvents SetUpStatus As ColumnHeader
    Friend WithEvents tbdBEImageList As ImageList
    Friend WithEvents Table_TBDBE As TableLayoutPanel
    Friend WithEvents ConstructionName As ColumnHeader
End Class
