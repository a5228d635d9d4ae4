<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGeometryWzd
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGeometryWzd))
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuBE = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RoofsInsulationEntirelyAboveDeckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RoofsMetalBuildingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RoofsAtticAndOtherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.WallsAboveGradeMassToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WallsAboveGradeMetalBuildingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WallsAboveGradeSteelFramedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WallsAboveGradeWoodFramedAndOtherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.WallsBelowGradeBelowGradeWallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.FloorsMassToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FloorsSteelJoistToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FloorsWoodFramedAndOtherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.SlabOnGradeFloorsUnheatedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SlabOnGradeFloorsHeatedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpaqueDoorsSwingingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpaqueDoorsNonswingingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.VerticalGlazingNonmetalFramingallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalGlazingMetalFramingcurtainwallstorefrontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalGlazingMetalFramingentranceDoorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalGlazingMetalFramingallOtherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.SkylightWithCurbGlassToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SkylightWithCurbPlasticToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SkylightWithoutCurbAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.UnassignedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.bgw = New System.ComponentModel.BackgroundWorker()
        Me.bgwImport = New System.ComponentModel.BackgroundWorker()
        Me.wzdGeometry = New EDSL.Controls.Wizard.WizardForm()
        Me.WizardWelcomePage1 = New EDSL.Controls.Wizard.WizardWelcomePage()
        Me.WizardPageBase2 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.txtProg = New System.Windows.Forms.Label()
        Me.prgLoading = New System.Windows.Forms.ProgressBar()
        Me.txtTBDFile = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.WizardPageBase6 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbRegulation = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbClimateZone = New System.Windows.Forms.ComboBox()
        Me.WizardPageBase3 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.tvaBE = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcBE = New EDSL.Controls.Tree.TreeColumn()
        Me.tcTasType = New EDSL.Controls.Tree.TreeColumn()
        Me.tcBEType = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeIcon1 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.NodeTextBox1 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox2 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox3 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.WizardPageBase5 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnConOpenDlg = New System.Windows.Forms.Button()
        Me.txtConDBPath = New System.Windows.Forms.TextBox()
        Me.WizardPageBase7 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbZGTFilter = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tvaZones = New EDSL.Controls.Tree.TreeViewAdv()
        Me.clnZones = New EDSL.Controls.Tree.TreeColumn()
        Me.clnCategory = New EDSL.Controls.Tree.TreeColumn()
        Me.clnSpaceType = New EDSL.Controls.Tree.TreeColumn()
        Me.clnBuildingAreaType = New EDSL.Controls.Tree.TreeColumn()
        Me.IconZone = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.txtZoneName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.txtZoneCategory = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.txtZoneSpaceType = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.txtBuildingAreaType = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.WizardPageBase4 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.lstOutput = New System.Windows.Forms.ListView()
        Me.colTask = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.WizardPageBase1 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.ContextMenuBE.SuspendLayout()
        Me.WizardPageBase2.SuspendLayout()
        Me.WizardPageBase6.SuspendLayout()
        Me.WizardPageBase3.SuspendLayout()
        Me.WizardPageBase5.SuspendLayout()
        Me.WizardPageBase7.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.WizardPageBase4.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'imgList
        '
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        Me.imgList.Images.SetKeyName(0, "tbddoc")
        Me.imgList.Images.SetKeyName(1, "zone")
        Me.imgList.Images.SetKeyName(2, "zonegroup")
        Me.imgList.Images.SetKeyName(3, "be")
        Me.imgList.Images.SetKeyName(4, "system")
        Me.imgList.Images.SetKeyName(5, "star.png")
        Me.imgList.Images.SetKeyName(6, "line")
        Me.imgList.Images.SetKeyName(7, "tick")
        Me.imgList.Images.SetKeyName(8, "cross")
        '
        'ContextMenuBE
        '
        Me.ContextMenuBE.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RoofsInsulationEntirelyAboveDeckToolStripMenuItem, Me.RoofsMetalBuildingToolStripMenuItem, Me.RoofsAtticAndOtherToolStripMenuItem, Me.ToolStripMenuItem1, Me.WallsAboveGradeMassToolStripMenuItem, Me.WallsAboveGradeMetalBuildingToolStripMenuItem, Me.WallsAboveGradeSteelFramedToolStripMenuItem, Me.WallsAboveGradeWoodFramedAndOtherToolStripMenuItem, Me.ToolStripMenuItem2, Me.WallsBelowGradeBelowGradeWallToolStripMenuItem, Me.ToolStripMenuItem3, Me.FloorsMassToolStripMenuItem, Me.FloorsSteelJoistToolStripMenuItem, Me.FloorsWoodFramedAndOtherToolStripMenuItem, Me.ToolStripMenuItem4, Me.SlabOnGradeFloorsUnheatedToolStripMenuItem, Me.SlabOnGradeFloorsHeatedToolStripMenuItem, Me.ToolStripMenuItem5, Me.OpaqueDoorsSwingingToolStripMenuItem, Me.OpaqueDoorsNonswingingToolStripMenuItem, Me.ToolStripMenuItem6, Me.VerticalGlazingNonmetalFramingallToolStripMenuItem, Me.VerticalGlazingMetalFramingcurtainwallstorefrontToolStripMenuItem, Me.VerticalGlazingMetalFramingentranceDoorToolStripMenuItem, Me.VerticalGlazingMetalFramingallOtherToolStripMenuItem, Me.ToolStripMenuItem7, Me.SkylightWithCurbGlassToolStripMenuItem, Me.SkylightWithCurbPlasticToolStripMenuItem, Me.SkylightWithoutCurbAllToolStripMenuItem, Me.ToolStripMenuItem8, Me.UnassignedToolStripMenuItem})
        Me.ContextMenuBE.Name = "ContextMenuBE"
        Me.ContextMenuBE.Size = New System.Drawing.Size(334, 558)
        '
        'RoofsInsulationEntirelyAboveDeckToolStripMenuItem
        '
        Me.RoofsInsulationEntirelyAboveDeckToolStripMenuItem.Name = "RoofsInsulationEntirelyAboveDeckToolStripMenuItem"
        Me.RoofsInsulationEntirelyAboveDeckToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.RoofsInsulationEntirelyAboveDeckToolStripMenuItem.Text = "Roofs, Insulation Entirely above Deck"
        '
        'RoofsMetalBuildingToolStripMenuItem
        '
        Me.RoofsMetalBuildingToolStripMenuItem.Name = "RoofsMetalBuildingToolStripMenuItem"
        Me.RoofsMetalBuildingToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.RoofsMetalBuildingToolStripMenuItem.Text = "Roofs, Metal Building"
        '
        'RoofsAtticAndOtherToolStripMenuItem
        '
        Me.RoofsAtticAndOtherToolStripMenuItem.Name = "RoofsAtticAndOtherToolStripMenuItem"
        Me.RoofsAtticAndOtherToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.RoofsAtticAndOtherToolStripMenuItem.Text = "Roofs, Attic and Other"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(330, 6)
        '
        'WallsAboveGradeMassToolStripMenuItem
        '
        Me.WallsAboveGradeMassToolStripMenuItem.Name = "WallsAboveGradeMassToolStripMenuItem"
        Me.WallsAboveGradeMassToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.WallsAboveGradeMassToolStripMenuItem.Text = "Walls, Above-Grade, Mass"
        '
        'WallsAboveGradeMetalBuildingToolStripMenuItem
        '
        Me.WallsAboveGradeMetalBuildingToolStripMenuItem.Name = "WallsAboveGradeMetalBuildingToolStripMenuItem"
        Me.WallsAboveGradeMetalBuildingToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.WallsAboveGradeMetalBuildingToolStripMenuItem.Text = "Walls, Above-Grade, Metal Building"
        '
        'WallsAboveGradeSteelFramedToolStripMenuItem
        '
        Me.WallsAboveGradeSteelFramedToolStripMenuItem.Name = "WallsAboveGradeSteelFramedToolStripMenuItem"
        Me.WallsAboveGradeSteelFramedToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.WallsAboveGradeSteelFramedToolStripMenuItem.Text = "Walls, Above-Grade, Steel Framed"
        '
        'WallsAboveGradeWoodFramedAndOtherToolStripMenuItem
        '
        Me.WallsAboveGradeWoodFramedAndOtherToolStripMenuItem.Name = "WallsAboveGradeWoodFramedAndOtherToolStripMenuItem"
        Me.WallsAboveGradeWoodFramedAndOtherToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.WallsAboveGradeWoodFramedAndOtherToolStripMenuItem.Text = "Walls, Above-Grade, Wood-Framed and Other"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(330, 6)
        '
        'WallsBelowGradeBelowGradeWallToolStripMenuItem
        '
        Me.WallsBelowGradeBelowGradeWallToolStripMenuItem.Name = "WallsBelowGradeBelowGradeWallToolStripMenuItem"
        Me.WallsBelowGradeBelowGradeWallToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.WallsBelowGradeBelowGradeWallToolStripMenuItem.Text = "Walls, Below-Grade, Below-Grade Wall"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(330, 6)
        '
        'FloorsMassToolStripMenuItem
        '
        Me.FloorsMassToolStripMenuItem.Name = "FloorsMassToolStripMenuItem"
        Me.FloorsMassToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.FloorsMassToolStripMenuItem.Text = "Floors, Mass"
        '
        'FloorsSteelJoistToolStripMenuItem
        '
        Me.FloorsSteelJoistToolStripMenuItem.Name = "FloorsSteelJoistToolStripMenuItem"
        Me.FloorsSteelJoistToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.FloorsSteelJoistToolStripMenuItem.Text = "Floors, Steel-Joist"
        '
        'FloorsWoodFramedAndOtherToolStripMenuItem
        '
        Me.FloorsWoodFramedAndOtherToolStripMenuItem.Name = "FloorsWoodFramedAndOtherToolStripMenuItem"
        Me.FloorsWoodFramedAndOtherToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.FloorsWoodFramedAndOtherToolStripMenuItem.Text = "Floors, Wood-Framed and Other"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(330, 6)
        '
        'SlabOnGradeFloorsUnheatedToolStripMenuItem
        '
        Me.SlabOnGradeFloorsUnheatedToolStripMenuItem.Name = "SlabOnGradeFloorsUnheatedToolStripMenuItem"
        Me.SlabOnGradeFloorsUnheatedToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.SlabOnGradeFloorsUnheatedToolStripMenuItem.Text = "Slab-On-Grade Floors, Unheated"
        '
        'SlabOnGradeFloorsHeatedToolStripMenuItem
        '
        Me.SlabOnGradeFloorsHeatedToolStripMenuItem.Name = "SlabOnGradeFloorsHeatedToolStripMenuItem"
        Me.SlabOnGradeFloorsHeatedToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.SlabOnGradeFloorsHeatedToolStripMenuItem.Text = "Slab-On-Grade Floors, Heated"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(330, 6)
        '
        'OpaqueDoorsSwingingToolStripMenuItem
        '
        Me.OpaqueDoorsSwingingToolStripMenuItem.Name = "OpaqueDoorsSwingingToolStripMenuItem"
        Me.OpaqueDoorsSwingingToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.OpaqueDoorsSwingingToolStripMenuItem.Text = "Opaque Doors, Swinging"
        '
        'OpaqueDoorsNonswingingToolStripMenuItem
        '
        Me.OpaqueDoorsNonswingingToolStripMenuItem.Name = "OpaqueDoorsNonswingingToolStripMenuItem"
        Me.OpaqueDoorsNonswingingToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.OpaqueDoorsNonswingingToolStripMenuItem.Text = "Opaque Doors, Nonswinging"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(330, 6)
        '
        'VerticalGlazingNonmetalFramingallToolStripMenuItem
        '
        Me.VerticalGlazingNonmetalFramingallToolStripMenuItem.Name = "VerticalGlazingNonmetalFramingallToolStripMenuItem"
        Me.VerticalGlazingNonmetalFramingallToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.VerticalGlazingNonmetalFramingallToolStripMenuItem.Text = "Vertical Glazing, Nonmetal framing (all)"
        '
        'VerticalGlazingMetalFramingcurtainwallstorefrontToolStripMenuItem
        '
        Me.VerticalGlazingMetalFramingcurtainwallstorefrontToolStripMenuItem.Name = "VerticalGlazingMetalFramingcurtainwallstorefrontToolStripMenuItem"
        Me.VerticalGlazingMetalFramingcurtainwallstorefrontToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.VerticalGlazingMetalFramingcurtainwallstorefrontToolStripMenuItem.Text = "Vertical Glazing, Metal framing (curtainwall/storefront)"
        '
        'VerticalGlazingMetalFramingentranceDoorToolStripMenuItem
        '
        Me.VerticalGlazingMetalFramingentranceDoorToolStripMenuItem.Name = "VerticalGlazingMetalFramingentranceDoorToolStripMenuItem"
        Me.VerticalGlazingMetalFramingentranceDoorToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.VerticalGlazingMetalFramingentranceDoorToolStripMenuItem.Text = "Vertical Glazing, Metal framing (entrance door)"
        '
        'VerticalGlazingMetalFramingallOtherToolStripMenuItem
        '
        Me.VerticalGlazingMetalFramingallOtherToolStripMenuItem.Name = "VerticalGlazingMetalFramingallOtherToolStripMenuItem"
        Me.VerticalGlazingMetalFramingallOtherToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.VerticalGlazingMetalFramingallOtherToolStripMenuItem.Text = "Vertical Glazing, Metal framing (all other)"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(330, 6)
        '
        'SkylightWithCurbGlassToolStripMenuItem
        '
        Me.SkylightWithCurbGlassToolStripMenuItem.Name = "SkylightWithCurbGlassToolStripMenuItem"
        Me.SkylightWithCurbGlassToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.SkylightWithCurbGlassToolStripMenuItem.Text = "Skylight with Curb, Glass"
        '
        'SkylightWithCurbPlasticToolStripMenuItem
        '
        Me.SkylightWithCurbPlasticToolStripMenuItem.Name = "SkylightWithCurbPlasticToolStripMenuItem"
        Me.SkylightWithCurbPlasticToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.SkylightWithCurbPlasticToolStripMenuItem.Text = "Skylight with Curb, Plastic"
        '
        'SkylightWithoutCurbAllToolStripMenuItem
        '
        Me.SkylightWithoutCurbAllToolStripMenuItem.Name = "SkylightWithoutCurbAllToolStripMenuItem"
        Me.SkylightWithoutCurbAllToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.SkylightWithoutCurbAllToolStripMenuItem.Text = "Skylight without Curb, All"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(330, 6)
        '
        'UnassignedToolStripMenuItem
        '
        Me.UnassignedToolStripMenuItem.Name = "UnassignedToolStripMenuItem"
        Me.UnassignedToolStripMenuItem.Size = New System.Drawing.Size(333, 22)
        Me.UnassignedToolStripMenuItem.Text = "- Unassigned -"
        '
        'bgw
        '
        Me.bgw.WorkerReportsProgress = True
        '
        'bgwImport
        '
        Me.bgwImport.WorkerReportsProgress = True
        '
        'wzdGeometry
        '
        Me.wzdGeometry.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzdGeometry.Location = New System.Drawing.Point(0, 0)
        Me.wzdGeometry.Margin = New System.Windows.Forms.Padding(4)
        Me.wzdGeometry.Name = "wzdGeometry"
        Me.wzdGeometry.PageIndex = 2
        Me.wzdGeometry.Pages.AddRange(New EDSL.Controls.Wizard.WizardPageBase() {Me.WizardWelcomePage1, Me.WizardPageBase2, Me.WizardPageBase6, Me.WizardPageBase3, Me.WizardPageBase5, Me.WizardPageBase7, Me.WizardPageBase4})
        Me.wzdGeometry.Size = New System.Drawing.Size(1056, 705)
        Me.wzdGeometry.TabIndex = 0
        '
        'WizardWelcomePage1
        '
        Me.WizardWelcomePage1.BackColor = System.Drawing.Color.White
        Me.WizardWelcomePage1.Description = "This wizard will guide you through the process of generating the baseline buildin" & _
    "g."
        Me.WizardWelcomePage1.Description2 = ""
        Me.WizardWelcomePage1.DontShow = True
        Me.WizardWelcomePage1.HeaderImage = CType(resources.GetObject("WizardWelcomePage1.HeaderImage"), System.Drawing.Image)
        Me.WizardWelcomePage1.Index = 0
        Me.WizardWelcomePage1.Margin = New System.Windows.Forms.Padding(4)
        Me.WizardWelcomePage1.Name = "WizardWelcomePage1"
        Me.WizardWelcomePage1.Size = New System.Drawing.Size(1056, 658)
        Me.WizardWelcomePage1.TabIndex = 0
        Me.WizardWelcomePage1.Title = "Baseline Generation Wizard"
        Me.WizardWelcomePage1.WizardPageParent = Me.wzdGeometry
        '
        'WizardPageBase2
        '
        Me.WizardPageBase2.Controls.Add(Me.txtProg)
        Me.WizardPageBase2.Controls.Add(Me.prgLoading)
        Me.WizardPageBase2.Controls.Add(Me.txtTBDFile)
        Me.WizardPageBase2.Controls.Add(Me.Label1)
        Me.WizardPageBase2.Description = "Select the TBD file to create the baseline files from."
        Me.WizardPageBase2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase2.Index = 1
        Me.WizardPageBase2.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase2.Name = "WizardPageBase2"
        Me.WizardPageBase2.Size = New System.Drawing.Size(1040, 594)
        Me.WizardPageBase2.TabIndex = 0
        Me.WizardPageBase2.Title = "Select TBD File"
        Me.WizardPageBase2.WizardPageParent = Me.wzdGeometry
        '
        'txtProg
        '
        Me.txtProg.AutoSize = True
        Me.txtProg.Location = New System.Drawing.Point(128, 214)
        Me.txtProg.Name = "txtProg"
        Me.txtProg.Size = New System.Drawing.Size(84, 13)
        Me.txtProg.TabIndex = 4
        Me.txtProg.Text = "[import progress]"
        '
        'prgLoading
        '
        Me.prgLoading.Location = New System.Drawing.Point(131, 234)
        Me.prgLoading.Name = "prgLoading"
        Me.prgLoading.Size = New System.Drawing.Size(517, 18)
        Me.prgLoading.TabIndex = 3
        '
        'txtTBDFile
        '
        Me.txtTBDFile.Location = New System.Drawing.Point(131, 150)
        Me.txtTBDFile.Multiline = True
        Me.txtTBDFile.Name = "txtTBDFile"
        Me.txtTBDFile.ReadOnly = True
        Me.txtTBDFile.Size = New System.Drawing.Size(517, 47)
        Me.txtTBDFile.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(128, 134)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "TBD File Path:"
        '
        'WizardPageBase6
        '
        Me.WizardPageBase6.Controls.Add(Me.Label5)
        Me.WizardPageBase6.Controls.Add(Me.cmbRegulation)
        Me.WizardPageBase6.Controls.Add(Me.Label3)
        Me.WizardPageBase6.Controls.Add(Me.cmbClimateZone)
        Me.WizardPageBase6.Description = "Set the climate zone for your building."
        Me.WizardPageBase6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase6.Index = 2
        Me.WizardPageBase6.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase6.Name = "WizardPageBase6"
        Me.WizardPageBase6.Size = New System.Drawing.Size(1040, 594)
        Me.WizardPageBase6.TabIndex = 0
        Me.WizardPageBase6.Title = "Select Climate Zone"
        Me.WizardPageBase6.WizardPageParent = Me.wzdGeometry
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(106, 86)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Regulation"
        '
        'cmbRegulation
        '
        Me.cmbRegulation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRegulation.FormattingEnabled = True
        Me.cmbRegulation.Location = New System.Drawing.Point(230, 83)
        Me.cmbRegulation.Name = "cmbRegulation"
        Me.cmbRegulation.Size = New System.Drawing.Size(247, 21)
        Me.cmbRegulation.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(106, 143)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Climate Zone"
        '
        'cmbClimateZone
        '
        Me.cmbClimateZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClimateZone.FormattingEnabled = True
        Me.cmbClimateZone.Location = New System.Drawing.Point(230, 140)
        Me.cmbClimateZone.Name = "cmbClimateZone"
        Me.cmbClimateZone.Size = New System.Drawing.Size(247, 21)
        Me.cmbClimateZone.TabIndex = 0
        '
        'WizardPageBase3
        '
        Me.WizardPageBase3.Controls.Add(Me.tvaBE)
        Me.WizardPageBase3.Description = "Specify the Building Elements Category"
        Me.WizardPageBase3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase3.Index = 3
        Me.WizardPageBase3.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase3.Name = "WizardPageBase3"
        Me.WizardPageBase3.Size = New System.Drawing.Size(1040, 594)
        Me.WizardPageBase3.TabIndex = 0
        Me.WizardPageBase3.Title = "Assign Building Elements"
        Me.WizardPageBase3.WizardPageParent = Me.wzdGeometry
        '
        'tvaBE
        '
        Me.tvaBE.BackColor = System.Drawing.SystemColors.Window
        Me.tvaBE.Columns.Add(Me.tcBE)
        Me.tvaBE.Columns.Add(Me.tcTasType)
        Me.tvaBE.Columns.Add(Me.tcBEType)
        Me.tvaBE.DefaultToolTipProvider = Nothing
        Me.tvaBE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaBE.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaBE.FullRowSelect = True
        Me.tvaBE.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaBE.Location = New System.Drawing.Point(0, 0)
        Me.tvaBE.Margin = New System.Windows.Forms.Padding(20)
        Me.tvaBE.Model = Nothing
        Me.tvaBE.Name = "tvaBE"
        Me.tvaBE.NodeControls.Add(Me.NodeIcon1)
        Me.tvaBE.NodeControls.Add(Me.NodeTextBox1)
        Me.tvaBE.NodeControls.Add(Me.NodeTextBox2)
        Me.tvaBE.NodeControls.Add(Me.NodeTextBox3)
        Me.tvaBE.Padding = New System.Windows.Forms.Padding(20)
        Me.tvaBE.SelectedNode = Nothing
        Me.tvaBE.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaBE.Size = New System.Drawing.Size(1040, 594)
        Me.tvaBE.TabIndex = 0
        Me.tvaBE.Text = "TreeViewAdv1"
        Me.tvaBE.UseColumns = True
        '
        'tcBE
        '
        Me.tcBE.Header = "Building Element"
        Me.tcBE.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcBE.TooltipText = Nothing
        Me.tcBE.Width = 350
        '
        'tcTasType
        '
        Me.tcTasType.Header = "Tas Building Element Type"
        Me.tcTasType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcTasType.TooltipText = Nothing
        Me.tcTasType.Width = 250
        '
        'tcBEType
        '
        Me.tcBEType.Header = "90.1 Surface Type"
        Me.tcBEType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcBEType.TooltipText = Nothing
        Me.tcBEType.Width = 250
        '
        'NodeIcon1
        '
        Me.NodeIcon1.DataPropertyName = "Image"
        Me.NodeIcon1.LeftMargin = 1
        Me.NodeIcon1.ParentColumn = Me.tcBE
        '
        'NodeTextBox1
        '
        Me.NodeTextBox1.DataPropertyName = "Text"
        Me.NodeTextBox1.EditEnabled = False
        Me.NodeTextBox1.IncrementalSearchEnabled = True
        Me.NodeTextBox1.LeftMargin = 3
        Me.NodeTextBox1.ParentColumn = Me.tcBE
        '
        'NodeTextBox2
        '
        Me.NodeTextBox2.DataPropertyName = "Type"
        Me.NodeTextBox2.EditEnabled = False
        Me.NodeTextBox2.IncrementalSearchEnabled = True
        Me.NodeTextBox2.LeftMargin = 3
        Me.NodeTextBox2.ParentColumn = Me.tcBEType
        '
        'NodeTextBox3
        '
        Me.NodeTextBox3.DataPropertyName = "TasBEType"
        Me.NodeTextBox3.EditEnabled = False
        Me.NodeTextBox3.IncrementalSearchEnabled = True
        Me.NodeTextBox3.LeftMargin = 3
        Me.NodeTextBox3.ParentColumn = Me.tcTasType
        '
        'WizardPageBase5
        '
        Me.WizardPageBase5.Controls.Add(Me.Label2)
        Me.WizardPageBase5.Controls.Add(Me.btnConOpenDlg)
        Me.WizardPageBase5.Controls.Add(Me.txtConDBPath)
        Me.WizardPageBase5.Description = "Enter the path to the 90.1 Constructions Database"
        Me.WizardPageBase5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase5.Index = 4
        Me.WizardPageBase5.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase5.Name = "WizardPageBase5"
        Me.WizardPageBase5.Size = New System.Drawing.Size(1040, 594)
        Me.WizardPageBase5.TabIndex = 0
        Me.WizardPageBase5.Title = "Select 90.1 Constructions Database"
        Me.WizardPageBase5.WizardPageParent = Me.wzdGeometry
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(80, 115)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(163, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "90.1 Construction Database (tcd)"
        '
        'btnConOpenDlg
        '
        Me.btnConOpenDlg.Location = New System.Drawing.Point(611, 154)
        Me.btnConOpenDlg.Name = "btnConOpenDlg"
        Me.btnConOpenDlg.Size = New System.Drawing.Size(25, 23)
        Me.btnConOpenDlg.TabIndex = 1
        Me.btnConOpenDlg.Text = "..."
        Me.btnConOpenDlg.UseVisualStyleBackColor = True
        '
        'txtConDBPath
        '
        Me.txtConDBPath.Location = New System.Drawing.Point(83, 131)
        Me.txtConDBPath.Multiline = True
        Me.txtConDBPath.Name = "txtConDBPath"
        Me.txtConDBPath.Size = New System.Drawing.Size(522, 46)
        Me.txtConDBPath.TabIndex = 0
        '
        'WizardPageBase7
        '
        Me.WizardPageBase7.Controls.Add(Me.SplitContainer1)
        Me.WizardPageBase7.Description = resources.GetString("WizardPageBase7.Description")
        Me.WizardPageBase7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase7.Index = 5
        Me.WizardPageBase7.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase7.Name = "WizardPageBase7"
        Me.WizardPageBase7.Size = New System.Drawing.Size(1040, 594)
        Me.WizardPageBase7.TabIndex = 0
        Me.WizardPageBase7.Title = "Specify Space Type, Zone Category and Building Area Type"
        Me.WizardPageBase7.WizardPageParent = Me.wzdGeometry
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TableLayoutPanel2)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(1040, 594)
        Me.SplitContainer1.SplitterDistance = 750
        Me.SplitContainer1.TabIndex = 3
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 131.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 137.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 526.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmbZGTFilter, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label4, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.tvaZones, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(1040, 594)
        Me.TableLayoutPanel2.TabIndex = 3
        '
        'cmbZGTFilter
        '
        Me.cmbZGTFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZGTFilter.DropDownWidth = 200
        Me.cmbZGTFilter.FormattingEnabled = True
        Me.cmbZGTFilter.Location = New System.Drawing.Point(134, 3)
        Me.cmbZGTFilter.Name = "cmbZGTFilter"
        Me.cmbZGTFilter.Size = New System.Drawing.Size(179, 21)
        Me.cmbZGTFilter.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(116, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Zone Group Type Filter"
        '
        'tvaZones
        '
        Me.tvaZones.BackColor = System.Drawing.SystemColors.Window
        Me.tvaZones.Columns.Add(Me.clnZones)
        Me.tvaZones.Columns.Add(Me.clnCategory)
        Me.tvaZones.Columns.Add(Me.clnSpaceType)
        Me.tvaZones.Columns.Add(Me.clnBuildingAreaType)
        Me.TableLayoutPanel2.SetColumnSpan(Me.tvaZones, 4)
        Me.tvaZones.DefaultToolTipProvider = Nothing
        Me.tvaZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaZones.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaZones.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaZones.Location = New System.Drawing.Point(3, 43)
        Me.tvaZones.Model = Nothing
        Me.tvaZones.Name = "tvaZones"
        Me.tvaZones.NodeControls.Add(Me.IconZone)
        Me.tvaZones.NodeControls.Add(Me.txtZoneName)
        Me.tvaZones.NodeControls.Add(Me.txtZoneCategory)
        Me.tvaZones.NodeControls.Add(Me.txtZoneSpaceType)
        Me.tvaZones.NodeControls.Add(Me.txtBuildingAreaType)
        Me.tvaZones.SelectedNode = Nothing
        Me.tvaZones.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaZones.Size = New System.Drawing.Size(1034, 548)
        Me.tvaZones.TabIndex = 0
        Me.tvaZones.Text = "Zones"
        Me.tvaZones.UseColumns = True
        '
        'clnZones
        '
        Me.clnZones.Header = "Zone"
        Me.clnZones.SortOrder = System.Windows.Forms.SortOrder.None
        Me.clnZones.TooltipText = Nothing
        Me.clnZones.Width = 225
        '
        'clnCategory
        '
        Me.clnCategory.Header = "Category"
        Me.clnCategory.SortOrder = System.Windows.Forms.SortOrder.None
        Me.clnCategory.TooltipText = Nothing
        Me.clnCategory.Width = 175
        '
        'clnSpaceType
        '
        Me.clnSpaceType.Header = "Space Type"
        Me.clnSpaceType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.clnSpaceType.TooltipText = Nothing
        Me.clnSpaceType.Width = 175
        '
        'clnBuildingAreaType
        '
        Me.clnBuildingAreaType.Header = "Building Area Type"
        Me.clnBuildingAreaType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.clnBuildingAreaType.TooltipText = Nothing
        Me.clnBuildingAreaType.Width = 175
        '
        'IconZone
        '
        Me.IconZone.DataPropertyName = "Image"
        Me.IconZone.LeftMargin = 1
        Me.IconZone.ParentColumn = Me.clnZones
        '
        'txtZoneName
        '
        Me.txtZoneName.DataPropertyName = "Text"
        Me.txtZoneName.EditEnabled = False
        Me.txtZoneName.IncrementalSearchEnabled = True
        Me.txtZoneName.LeftMargin = 3
        Me.txtZoneName.ParentColumn = Me.clnZones
        '
        'txtZoneCategory
        '
        Me.txtZoneCategory.DataPropertyName = "ZoneCategory"
        Me.txtZoneCategory.EditEnabled = False
        Me.txtZoneCategory.IncrementalSearchEnabled = True
        Me.txtZoneCategory.LeftMargin = 3
        Me.txtZoneCategory.ParentColumn = Me.clnCategory
        '
        'txtZoneSpaceType
        '
        Me.txtZoneSpaceType.DataPropertyName = "SpaceType"
        Me.txtZoneSpaceType.EditEnabled = False
        Me.txtZoneSpaceType.IncrementalSearchEnabled = True
        Me.txtZoneSpaceType.LeftMargin = 3
        Me.txtZoneSpaceType.ParentColumn = Me.clnSpaceType
        '
        'txtBuildingAreaType
        '
        Me.txtBuildingAreaType.DataPropertyName = "BuildingAreaType"
        Me.txtBuildingAreaType.EditEnabled = False
        Me.txtBuildingAreaType.IncrementalSearchEnabled = True
        Me.txtBuildingAreaType.LeftMargin = 3
        Me.txtBuildingAreaType.ParentColumn = Me.clnBuildingAreaType
        '
        'WizardPageBase4
        '
        Me.WizardPageBase4.Controls.Add(Me.TableLayoutPanel1)
        Me.WizardPageBase4.Description = "Create baseline buildings."
        Me.WizardPageBase4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase4.HideNextButton = True
        Me.WizardPageBase4.Index = 6
        Me.WizardPageBase4.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase4.Name = "WizardPageBase4"
        Me.WizardPageBase4.Size = New System.Drawing.Size(1040, 594)
        Me.WizardPageBase4.TabIndex = 0
        Me.WizardPageBase4.Title = "Generate the Baseline building(s)"
        Me.WizardPageBase4.WizardPageParent = Me.wzdGeometry
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnRun, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lstOutput, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1040, 594)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'btnRun
        '
        Me.btnRun.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnRun.Image = CType(resources.GetObject("btnRun.Image"), System.Drawing.Image)
        Me.btnRun.Location = New System.Drawing.Point(945, 562)
        Me.btnRun.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(75, 23)
        Me.btnRun.TabIndex = 1
        Me.btnRun.Text = "Run"
        Me.btnRun.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRun.UseVisualStyleBackColor = True
        '
        'lstOutput
        '
        Me.lstOutput.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTask})
        Me.lstOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstOutput.Location = New System.Drawing.Point(20, 20)
        Me.lstOutput.Margin = New System.Windows.Forms.Padding(20)
        Me.lstOutput.Name = "lstOutput"
        Me.lstOutput.Size = New System.Drawing.Size(1000, 514)
        Me.lstOutput.SmallImageList = Me.imgList
        Me.lstOutput.TabIndex = 2
        Me.lstOutput.UseCompatibleStateImageBehavior = False
        Me.lstOutput.View = System.Windows.Forms.View.Details
        '
        'colTask
        '
        Me.colTask.Text = "Task"
        Me.colTask.Width = 512
        '
        'WizardPageBase1
        '
        Me.WizardPageBase1.Description = "Select the source TBD File"
        Me.WizardPageBase1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase1.Index = 0
        Me.WizardPageBase1.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase1.Name = "WizardPageBase1"
        Me.WizardPageBase1.Size = New System.Drawing.Size(605, 385)
        Me.WizardPageBase1.TabIndex = 0
        Me.WizardPageBase1.Title = "Select the Source TBD"
        Me.WizardPageBase1.WizardPageParent = Me.wzdGeometry
        '
        'frmGeometryWzd
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1056, 705)
        Me.Controls.Add(Me.wzdGeometry)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmGeometryWzd"
        Me.Text = "Baseline Generation Wizard"
        Me.ContextMenuBE.ResumeLayout(False)
        Me.WizardPageBase2.ResumeLayout(False)
        Me.WizardPageBase2.PerformLayout()
        Me.WizardPageBase6.ResumeLayout(False)
        Me.WizardPageBase6.PerformLayout()
        Me.WizardPageBase3.ResumeLayout(False)
        Me.WizardPageBase5.ResumeLayout(False)
        Me.WizardPageBase5.PerformLayout()
        Me.WizardPageBase7.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.WizardPageBase4.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wzdGeometry As EDSL.Controls.Wizard.WizardForm
    Friend WithEvents WizardPageBase1 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardWelcomePage1 As EDSL.Controls.Wizard.WizardWelcomePage
    Friend WithEvents WizardPageBase2 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents prgLoading As System.Windows.Forms.ProgressBar
    Friend WithEvents txtTBDFile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents WizardPageBase3 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents tvaBE As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcBE As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcBEType As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents NodeTextBox1 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeTextBox2 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeIcon1 As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents ContextMenuBE As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RoofsInsulationEntirelyAboveDeckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RoofsMetalBuildingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RoofsAtticAndOtherToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WallsAboveGradeMassToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WallsAboveGradeMetalBuildingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WallsAboveGradeSteelFramedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WallsAboveGradeWoodFramedAndOtherToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents WallsBelowGradeBelowGradeWallToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FloorsMassToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FloorsSteelJoistToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FloorsWoodFramedAndOtherToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SlabOnGradeFloorsUnheatedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SlabOnGradeFloorsHeatedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpaqueDoorsSwingingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpaqueDoorsNonswingingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents VerticalGlazingNonmetalFramingallToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerticalGlazingMetalFramingcurtainwallstorefrontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerticalGlazingMetalFramingentranceDoorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerticalGlazingMetalFramingallOtherToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SkylightWithCurbGlassToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SkylightWithCurbPlasticToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SkylightWithoutCurbAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UnassignedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WizardPageBase4 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents WizardPageBase5 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnConOpenDlg As System.Windows.Forms.Button
    Friend WithEvents txtConDBPath As System.Windows.Forms.TextBox
    Friend WithEvents WizardPageBase6 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbClimateZone As System.Windows.Forms.ComboBox
    Friend WithEvents WizardPageBase7 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents tvaZones As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents clnZones As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents clnCategory As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents clnSpaceType As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents txtZoneName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents txtZoneCategory As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents txtZoneSpaceType As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents IconZone As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents cmbZGTFilter As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lstOutput As System.Windows.Forms.ListView
    Friend WithEvents colTask As System.Windows.Forms.ColumnHeader
    Friend WithEvents bgw As System.ComponentModel.BackgroundWorker
    Friend WithEvents txtProg As System.Windows.Forms.Label
    Friend WithEvents bgwImport As System.ComponentModel.BackgroundWorker
    Friend WithEvents tcTasType As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents NodeTextBox3 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents clnBuildingAreaType As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents txtBuildingAreaType As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbRegulation As System.Windows.Forms.ComboBox
End Class
