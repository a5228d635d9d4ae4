<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblClimateZone = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.lblEnergyOption = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.lblBuildingApplication = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabStoreys = New System.Windows.Forms.TabPage()
        Me.tvaStoreys = New EDSL.Controls.Tree.TreeViewAdv()
        Me.colStorey = New EDSL.Controls.Tree.TreeColumn()
        Me.colZones = New EDSL.Controls.Tree.TreeColumn()
        Me.nodeStoreyIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodeStoreyName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeZoneCount = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.btnAddStorey = New System.Windows.Forms.Button()
        Me.btnRemoveStorey = New System.Windows.Forms.Button()
        Me.tabGlazing = New System.Windows.Forms.TabPage()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStoreyName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSector = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colArea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colAirConEnergy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHeight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colUValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colShadingG = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colShadingP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colShadingPoverH = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tabResults = New System.Windows.Forms.TabPage()
        Me.tvaResults = New EDSL.Controls.Tree.TreeViewAdv()
        Me.colResult = New EDSL.Controls.Tree.TreeColumn()
        Me.colTarget = New EDSL.Controls.Tree.TreeColumn()
        Me.colTotal = New EDSL.Controls.Tree.TreeColumn()
        Me.colPC = New EDSL.Controls.Tree.TreeColumn()
        Me.nodeResultIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodeResultName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeTarget = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodeTotal = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodePC = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.tabStoreys.SuspendLayout()
        Me.tabGlazing.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabResults.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 0
        '
        'lblClimateZone
        '
        Me.lblClimateZone.AutoSize = True
        Me.lblClimateZone.Location = New System.Drawing.Point(12, 36)
        Me.lblClimateZone.Name = "lblClimateZone"
        Me.lblClimateZone.Text = "Climate Zone"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.ComboBox1.Location = New System.Drawing.Point(100, 33)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox1.TabIndex = 1
        '
        'lblEnergyOption
        '
        Me.lblEnergyOption.AutoSize = True
        Me.lblEnergyOption.Location = New System.Drawing.Point(200, 36)
        Me.lblEnergyOption.Name = "lblEnergyOption"
        Me.lblEnergyOption.Text = "Energy Index Option"
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Items.AddRange(New Object() {"None Selected", "A", "B"})
        Me.ComboBox2.Location = New System.Drawing.Point(320, 33)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(110, 21)
        Me.ComboBox2.TabIndex = 2
        '
        'lblBuildingApplication
        '
        Me.lblBuildingApplication.AutoSize = True
        Me.lblBuildingApplication.Location = New System.Drawing.Point(450, 36)
        Me.lblBuildingApplication.Name = "lblBuildingApplication"
        Me.lblBuildingApplication.Text = "Building Application"
        '
        'ComboBox3
        '
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.Items.AddRange(New Object() {"None Selected", "Class 3", "Class 9c", "Display Glazing", "Other"})
        Me.ComboBox3.Location = New System.Drawing.Point(570, 33)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(130, 21)
        Me.ComboBox3.TabIndex = 3
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tabStoreys)
        Me.TabControl1.Controls.Add(Me.tabGlazing)
        Me.TabControl1.Controls.Add(Me.tabResults)
        Me.TabControl1.Location = New System.Drawing.Point(12, 64)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(860, 480)
        Me.TabControl1.TabIndex = 4
        '
        'tabStoreys
        '
        Me.tabStoreys.Controls.Add(Me.tvaStoreys)
        Me.tabStoreys.Controls.Add(Me.btnAddStorey)
        Me.tabStoreys.Controls.Add(Me.btnRemoveStorey)
        Me.tabStoreys.Name = "tabStoreys"
        Me.tabStoreys.Size = New System.Drawing.Size(852, 454)
        Me.tabStoreys.Text = "Storey Setup"
        '
        'tvaStoreys
        '
        Me.tvaStoreys.AllowDrop = True
        Me.tvaStoreys.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvaStoreys.BackColor = System.Drawing.SystemColors.Window
        Me.tvaStoreys.Columns.Add(Me.colStorey)
        Me.tvaStoreys.Columns.Add(Me.colZones)
        Me.tvaStoreys.Location = New System.Drawing.Point(6, 6)
        Me.tvaStoreys.Name = "tvaStoreys"
        Me.tvaStoreys.NodeControls.Add(Me.nodeStoreyIcon)
        Me.tvaStoreys.NodeControls.Add(Me.nodeStoreyName)
        Me.tvaStoreys.NodeControls.Add(Me.nodeZoneCount)
        Me.tvaStoreys.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaStoreys.Size = New System.Drawing.Size(700, 420)
        Me.tvaStoreys.TabIndex = 0
        Me.tvaStoreys.UseColumns = True
        '
        'colStorey
        '
        Me.colStorey.Header = "Storey / Zone"
        Me.colStorey.Width = 400
        '
        'colZones
        '
        Me.colZones.Header = "Zones"
        Me.colZones.Width = 80
        '
        'nodeStoreyIcon
        '
        Me.nodeStoreyIcon.DataPropertyName = "Image"
        Me.nodeStoreyIcon.ParentColumn = Me.colStorey
        '
        'nodeStoreyName
        '
        Me.nodeStoreyName.DataPropertyName = "Name"
        Me.nodeStoreyName.EditEnabled = True
        Me.nodeStoreyName.ParentColumn = Me.colStorey
        '
        'nodeZoneCount
        '
        Me.nodeZoneCount.DataPropertyName = "ZoneCount"
        Me.nodeZoneCount.EditEnabled = False
        Me.nodeZoneCount.ParentColumn = Me.colZones
        '
        'btnAddStorey
        '
        Me.btnAddStorey.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddStorey.Location = New System.Drawing.Point(720, 6)
        Me.btnAddStorey.Name = "btnAddStorey"
        Me.btnAddStorey.Size = New System.Drawing.Size(120, 25)
        Me.btnAddStorey.TabIndex = 1
        Me.btnAddStorey.Text = "Add Storey"
        '
        'btnRemoveStorey
        '
        Me.btnRemoveStorey.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveStorey.Location = New System.Drawing.Point(720, 37)
        Me.btnRemoveStorey.Name = "btnRemoveStorey"
        Me.btnRemoveStorey.Size = New System.Drawing.Size(120, 25)
        Me.btnRemoveStorey.TabIndex = 2
        Me.btnRemoveStorey.Text = "Remove Storey"
        '
        'tabGlazing
        '
        Me.tabGlazing.Controls.Add(Me.DataGridView1)
        Me.tabGlazing.Controls.Add(Me.Label3)
        Me.tabGlazing.Name = "tabGlazing"
        Me.tabGlazing.Size = New System.Drawing.Size(852, 454)
        Me.tabGlazing.Text = "Glazing Setup"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.AutoGenerateColumns = False
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colName, Me.colStoreyName, Me.colSector, Me.colArea, Me.colAirConEnergy, Me.colHeight, Me.colUValue, Me.colGValue, Me.colShadingG, Me.colShadingP, Me.colShadingPoverH})
        Me.DataGridView1.Location = New System.Drawing.Point(6, 6)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(840, 400)
        Me.DataGridView1.TabIndex = 0
        '
        'colName
        '
        Me.colName.DataPropertyName = "Name"
        Me.colName.HeaderText = "Element Name"
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        '
        'colStoreyName
        '
        Me.colStoreyName.DataPropertyName = "StoreyName"
        Me.colStoreyName.HeaderText = "Storey"
        Me.colStoreyName.Name = "colStoreyName"
        Me.colStoreyName.ReadOnly = True
        '
        'colSector
        '
        Me.colSector.DataPropertyName = "SectorName"
        Me.colSector.HeaderText = "Sector"
        Me.colSector.Name = "colSector"
        Me.colSector.ReadOnly = True
        '
        'colArea
        '
        Me.colArea.DataPropertyName = "Area"
        Me.colArea.HeaderText = "Area (m²)"
        Me.colArea.Name = "colArea"
        Me.colArea.ReadOnly = True
        '
        'colAirConEnergy
        '
        Me.colAirConEnergy.DataPropertyName = "AirConEnergy"
        Me.colAirConEnergy.HeaderText = "Air Con. Energy Value"
        Me.colAirConEnergy.Name = "colAirConEnergy"
        Me.colAirConEnergy.ReadOnly = True
        '
        'colHeight
        '
        Me.colHeight.DataPropertyName = "HeightCurrent"
        Me.colHeight.HeaderText = "Height (m)"
        Me.colHeight.Name = "colHeight"
        '
        'colUValue
        '
        Me.colUValue.DataPropertyName = "UValueCurrent"
        Me.colUValue.HeaderText = "U-Value (W/m²K)"
        Me.colUValue.Name = "colUValue"
        '
        'colGValue
        '
        Me.colGValue.DataPropertyName = "GValueCurrent"
        Me.colGValue.HeaderText = "SHGC"
        Me.colGValue.Name = "colGValue"
        '
        'colShadingG
        '
        Me.colShadingG.DataPropertyName = "ShadingG"
        Me.colShadingG.HeaderText = "Shade G (m)"
        Me.colShadingG.Name = "colShadingG"
        '
        'colShadingP
        '
        Me.colShadingP.DataPropertyName = "ShadingP"
        Me.colShadingP.HeaderText = "Shade P (m)"
        Me.colShadingP.Name = "colShadingP"
        '
        'colShadingPoverH
        '
        Me.colShadingPoverH.DataPropertyName = "ShadingPoverH"
        Me.colShadingPoverH.HeaderText = "Shade P/H"
        Me.colShadingPoverH.Name = "colShadingPoverH"
        Me.colShadingPoverH.ReadOnly = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 420)
        Me.Label3.Name = "Label3"
        '
        'tabResults
        '
        Me.tabResults.Controls.Add(Me.tvaResults)
        Me.tabResults.Controls.Add(Me.Label4)
        Me.tabResults.Controls.Add(Me.btnExport)
        Me.tabResults.Name = "tabResults"
        Me.tabResults.Size = New System.Drawing.Size(852, 454)
        Me.tabResults.Text = "Results"
        '
        'tvaResults
        '
        Me.tvaResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvaResults.BackColor = System.Drawing.SystemColors.Window
        Me.tvaResults.Columns.Add(Me.colResult)
        Me.tvaResults.Columns.Add(Me.colTarget)
        Me.tvaResults.Columns.Add(Me.colTotal)
        Me.tvaResults.Columns.Add(Me.colPC)
        Me.tvaResults.Location = New System.Drawing.Point(6, 6)
        Me.tvaResults.Name = "tvaResults"
        Me.tvaResults.NodeControls.Add(Me.nodeResultIcon)
        Me.tvaResults.NodeControls.Add(Me.nodeResultName)
        Me.tvaResults.NodeControls.Add(Me.nodeTarget)
        Me.tvaResults.NodeControls.Add(Me.nodeTotal)
        Me.tvaResults.NodeControls.Add(Me.nodePC)
        Me.tvaResults.Size = New System.Drawing.Size(840, 400)
        Me.tvaResults.TabIndex = 0
        Me.tvaResults.UseColumns = True
        '
        'colResult
        '
        Me.colResult.Header = "Storey/Sector"
        Me.colResult.Width = 300
        '
        'colTarget
        '
        Me.colTarget.Header = "Target Air Con. Energy"
        Me.colTarget.Width = 160
        '
        'colTotal
        '
        Me.colTotal.Header = "Total Air Con. Energy"
        Me.colTotal.Width = 160
        '
        'colPC
        '
        Me.colPC.Header = "% of Target"
        Me.colPC.Width = 100
        '
        'nodeResultIcon
        '
        Me.nodeResultIcon.DataPropertyName = "Image"
        Me.nodeResultIcon.ParentColumn = Me.colResult
        '
        'nodeResultName
        '
        Me.nodeResultName.DataPropertyName = "Name"
        Me.nodeResultName.EditEnabled = False
        Me.nodeResultName.ParentColumn = Me.colResult
        '
        'nodeTarget
        '
        Me.nodeTarget.DataPropertyName = "Target"
        Me.nodeTarget.EditEnabled = False
        Me.nodeTarget.ParentColumn = Me.colTarget
        '
        'nodeTotal
        '
        Me.nodeTotal.DataPropertyName = "Total"
        Me.nodeTotal.EditEnabled = False
        Me.nodeTotal.ParentColumn = Me.colTotal
        '
        'nodePC
        '
        Me.nodePC.DataPropertyName = "PCofTarget"
        Me.nodePC.EditEnabled = False
        Me.nodePC.ParentColumn = Me.colPC
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 420)
        Me.Label4.Name = "Label4"
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(726, 415)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(120, 25)
        Me.btnExport.TabIndex = 1
        Me.btnExport.Text = "Export to Excel"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.Add("Storey", CType(resources.GetObject("Storey"), System.Drawing.Image))
        Me.ImageList1.Images.Add("Zone", CType(resources.GetObject("Zone"), System.Drawing.Image))
        Me.ImageList1.Images.Add("SectorPass", CType(resources.GetObject("SectorPass"), System.Drawing.Image))
        Me.ImageList1.Images.Add("StoreyFail", CType(resources.GetObject("StoreyFail"), System.Drawing.Image))
        Me.ImageList1.Images.Add("SectorFail", CType(resources.GetObject("SectorFail"), System.Drawing.Image))
        Me.ImageList1.Images.Add("InternalPass", CType(resources.GetObject("InternalPass"), System.Drawing.Image))
        Me.ImageList1.Images.Add("InternalFail", CType(resources.GetObject("InternalFail"), System.Drawing.Image))
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(884, 556)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblClimateZone)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.lblEnergyOption)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.lblBuildingApplication)
        Me.Controls.Add(Me.ComboBox3)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "BCA Section J2 Glazing Tool"
        Me.TabControl1.ResumeLayout(False)
        Me.tabStoreys.ResumeLayout(False)
        Me.tabGlazing.ResumeLayout(False)
        Me.tabGlazing.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabResults.ResumeLayout(False)
        Me.tabResults.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblClimateZone As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblEnergyOption As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblBuildingApplication As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabStoreys As System.Windows.Forms.TabPage
    Friend WithEvents tvaStoreys As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents colStorey As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents colZones As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodeStoreyIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nodeStoreyName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeZoneCount As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents btnAddStorey As System.Windows.Forms.Button
    Friend WithEvents btnRemoveStorey As System.Windows.Forms.Button
    Friend WithEvents tabGlazing As System.Windows.Forms.TabPage
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStoreyName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSector As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colArea As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAirConEnergy As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHeight As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colGValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colShadingG As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colShadingP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colShadingPoverH As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tabResults As System.Windows.Forms.TabPage
    Friend WithEvents tvaResults As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents colResult As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents colTarget As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents colTotal As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents colPC As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodeResultIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nodeResultName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeTarget As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeTotal As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodePC As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
