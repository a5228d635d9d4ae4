Partial Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBDWizard))
        Me.ContextMenuBE = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuBEWalls = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBECurtainWall = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBEWin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBEFloors = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBERoof = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBERooflights = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBERoofWin = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBEIntWalls = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBEIntWin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBEIntFloors = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBEPedDoors = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBEDisplayWin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBEVehAccDoors = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBEHUEDoors = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuBEUnassigned = New System.Windows.Forms.ToolStripMenuItem()
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuDC = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ControlBasedOnOccupancyDensityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ControlBasedOnGasSensorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnhancedNaturalVentilationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuSourceSet = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UpdateSourceTBDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReExportAndMergeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UseActualSourceTBDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectExistingTBDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddPCMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemovePCMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuRefBuild = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.PlacesOfAssemblyOfficeShopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResidentalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndustrialAndStorageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WizardForm1 = New EDSL.Controls.Wizard.WizardForm()
        Me.WizardPageBase1 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.tvaSourceTBD = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcSource = New EDSL.Controls.Tree.TreeColumn()
        Me.tcNotionalSource = New EDSL.Controls.Tree.TreeColumn()
        Me.tcPCMSource = New EDSL.Controls.Tree.TreeColumn()
        Me.ncTBDIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.ncSourceTextBox = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ncNotionalTextBox = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ncPCMTextBox = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.lblProg = New System.Windows.Forms.Label()
        Me.tvwRpt = New System.Windows.Forms.TreeView()
        Me.lblRpt = New System.Windows.Forms.Label()
        Me.btnSourceTBD = New System.Windows.Forms.Button()
        Me.WizardPageBase2 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbModularADL2T3 = New System.Windows.Forms.ComboBox()
        Me.cmbModularYears = New System.Windows.Forms.ComboBox()
        Me.chkModular = New System.Windows.Forms.CheckBox()
        Me.cmbElecPowerFactor = New System.Windows.Forms.ComboBox()
        Me.chkHVACMonitoring = New System.Windows.Forms.CheckBox()
        Me.chkLightMetering = New System.Windows.Forms.CheckBox()
        Me.chkAccreditedConstructions = New System.Windows.Forms.CheckBox()
        Me.chkDoPartL = New System.Windows.Forms.CheckBox()
        Me.chkDoEPC = New System.Windows.Forms.CheckBox()
        Me.cmbCountry = New System.Windows.Forms.ComboBox()
        Me.txtNCMVersion = New System.Windows.Forms.TextBox()
        Me.lblModularADL2T3 = New System.Windows.Forms.Label()
        Me.lblModularYears = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tvaRefBuild = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcRefSourceTBD = New EDSL.Controls.Tree.TreeColumn()
        Me.tcRefType = New EDSL.Controls.Tree.TreeColumn()
        Me.TBDIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.SourceTBDName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ReferenceType = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.lblRefBuild = New System.Windows.Forms.Label()
        Me.WizardPageBase3 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tvaInfiltration = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcInfTBDSource = New EDSL.Controls.Tree.TreeColumn()
        Me.tcInfDescription = New EDSL.Controls.Tree.TreeColumn()
        Me.tcInfAirPerm = New EDSL.Controls.Tree.TreeColumn()
        Me.tcInfACH = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeInfIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.NodeInfTBDSource = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeInfDescription = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeInfAirPerm = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeInfACH = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.chkAirPermCheck = New System.Windows.Forms.CheckBox()
        Me.WizardPageBase4 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.tvaBE = New EDSL.Controls.Tree.TreeViewAdv()
        Me.TreeColumn13 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn14 = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeIcon1 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.NodeTextBox13 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox14 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.WizardPageBase5 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.btnUVRefresh = New System.Windows.Forms.Button()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.lvwUValuesIreland = New System.Windows.Forms.ListView()
        Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblStep4Label3 = New System.Windows.Forms.Label()
        Me.lblStep4Label2 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lvwUValues = New System.Windows.Forms.ListView()
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.WizardPageBase6 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnConOpenDlg = New System.Windows.Forms.Button()
        Me.txtConDatabasePath = New System.Windows.Forms.TextBox()
        Me.WizardPageBase7 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbZGTFilter = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tvaLighting = New EDSL.Controls.Tree.TreeViewAdv()
        Me.TreeColumn1 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn2 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn3 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn4 = New EDSL.Controls.Tree.TreeColumn()
        Me.tcLightingEfficiency = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn5 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn6 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn7 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn8 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn9 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn10 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn11 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn12 = New EDSL.Controls.Tree.TreeColumn()
        Me.NodeIcon2 = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.NodeTextBox1 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox2 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox3 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox4 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox5 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox6 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox7 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox16 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox8 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox9 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox10 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox11 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox12 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox15 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.btnUndo = New System.Windows.Forms.Button()
        Me.btnRedo = New System.Windows.Forms.Button()
        Me.WizardPageBase9 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.tlpHVACSetup = New System.Windows.Forms.TableLayoutPanel()
        Me.flpActive = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblActive = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.tvwHVACSetups = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcHVACName = New EDSL.Controls.Tree.TreeColumn()
        Me.tcHVACSys = New EDSL.Controls.Tree.TreeColumn()
        Me.tcHVACDesc = New EDSL.Controls.Tree.TreeColumn()
        Me.nodActive = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodHVACName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodHVACCount = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodHVACDesc = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.flpButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnHVACAdd = New System.Windows.Forms.Button()
        Me.btnHVACCopy = New System.Windows.Forms.Button()
        Me.btnHVACDel = New System.Windows.Forms.Button()
        Me.WizardPageBase10 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.tlpTabControlHider = New System.Windows.Forms.TableLayoutPanel()
        Me.tcHidden = New System.Windows.Forms.TabControl()
        Me.tcBRUCKL = New System.Windows.Forms.TabControl()
        Me.TabGeneral = New System.Windows.Forms.TabPage()
        Me.dtpInspectionDate = New System.Windows.Forms.DateTimePicker()
        Me.cmbIndexType = New System.Windows.Forms.ComboBox()
        Me.cmbNOSLevel = New System.Windows.Forms.ComboBox()
        Me.cmbContextType = New System.Windows.Forms.ComboBox()
        Me.cmbBuildingEnvironment = New System.Windows.Forms.ComboBox()
        Me.cmbMainHeatingFuel = New System.Windows.Forms.ComboBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.cmbLanguage = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.cmbTransactionType = New System.Windows.Forms.ComboBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TabProjDetails = New System.Windows.Forms.TabPage()
        Me.chkAlt6 = New System.Windows.Forms.CheckBox()
        Me.chkAlt5 = New System.Windows.Forms.CheckBox()
        Me.chkAlt4 = New System.Windows.Forms.CheckBox()
        Me.chkAlt3 = New System.Windows.Forms.CheckBox()
        Me.chkAlt2 = New System.Windows.Forms.CheckBox()
        Me.chkAlt1 = New System.Windows.Forms.CheckBox()
        Me.txtAddress0 = New System.Windows.Forms.TextBox()
        Me.txtAddress3 = New System.Windows.Forms.TextBox()
        Me.txtAddress2 = New System.Windows.Forms.TextBox()
        Me.txtPropertyRef = New System.Windows.Forms.TextBox()
        Me.lblPropertyRef = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cmbProjBuildCat = New System.Windows.Forms.ComboBox()
        Me.cmbProjBuildType = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtProjPostcode = New System.Windows.Forms.TextBox()
        Me.txtProjCity = New System.Windows.Forms.TextBox()
        Me.txtAddress1 = New System.Windows.Forms.TextBox()
        Me.txtProjName = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbProjBuildStage = New System.Windows.Forms.ComboBox()
        Me.TabCertDetails = New System.Windows.Forms.TabPage()
        Me.btnSaveCertifierDetails = New System.Windows.Forms.Button()
        Me.btnLoadCertifierDetails = New System.Windows.Forms.Button()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.cmbQualifications = New System.Windows.Forms.ComboBox()
        Me.txtAssesorNumber = New System.Windows.Forms.TextBox()
        Me.txtAccreditationScheme = New System.Windows.Forms.TextBox()
        Me.txtEPCgenCode = New System.Windows.Forms.TextBox()
        Me.lblEPCGenCode = New System.Windows.Forms.Label()
        Me.chkEPCgenkey = New System.Windows.Forms.CheckBox()
        Me.txtCertPostcode = New System.Windows.Forms.TextBox()
        Me.txtCertCity = New System.Windows.Forms.TextBox()
        Me.txtCertAddress = New System.Windows.Forms.TextBox()
        Me.txtCertTelephone = New System.Windows.Forms.TextBox()
        Me.txtCertName = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.TabEmployerDetails = New System.Windows.Forms.TabPage()
        Me.btnSaveEmployerDetails = New System.Windows.Forms.Button()
        Me.btnLoadEmployerDetails = New System.Windows.Forms.Button()
        Me.cmbRelatedPartyDisclosure = New System.Windows.Forms.ComboBox()
        Me.dtpInsuranceExpiryDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpInsuranceStartDate = New System.Windows.Forms.DateTimePicker()
        Me.txtInsurancePILimit = New System.Windows.Forms.TextBox()
        Me.txtInsurancePolicyNumber = New System.Windows.Forms.TextBox()
        Me.txtInsurer = New System.Windows.Forms.TextBox()
        Me.txtEmployerAddress = New System.Windows.Forms.TextBox()
        Me.txtEmployerName = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.TabAirConditioningQuestionaire = New System.Windows.Forms.TabPage()
        Me.txtExactTotalRatedOutput = New System.Windows.Forms.TextBox()
        Me.cmbAirConInspection = New System.Windows.Forms.ComboBox()
        Me.cmbRatedOutput = New System.Windows.Forms.ComboBox()
        Me.cmbAirCon = New System.Windows.Forms.ComboBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.TabRecommendations = New System.Windows.Forms.TabPage()
        Me.tlpRecommendations = New System.Windows.Forms.TableLayoutPanel()
        Me.lvwRecommendations = New System.Windows.Forms.ListView()
        Me.chRecCode = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chRecText = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chRecEnergyImpact = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chRecCO2Impact = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chRecPayback = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.chRecComment = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnAddRec = New System.Windows.Forms.Button()
        Me.btnEditRec = New System.Windows.Forms.Button()
        Me.btnRemoveRec = New System.Windows.Forms.Button()
        Me.WizardPageBase8 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlGeneration1 = New UKBRStudio.pnlGeneration()
        Me.tcHeatingCircuit = New EDSL.Controls.Tree.TreeColumn()
        Me.tcHeatingSystemType = New EDSL.Controls.Tree.TreeColumn()
        Me.tcHeatSource = New EDSL.Controls.Tree.TreeColumn()
        Me.tcHVACSystemType = New EDSL.Controls.Tree.TreeColumn()
        Me.ncHeatingCircuit = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nccmbHeatingSystemType = New EDSL.Controls.Tree.NodeControls.NodeComboBox()
        Me.nccmbHeatSource = New EDSL.Controls.Tree.NodeControls.NodeComboBox()
        Me.nccmbHVACSystemType = New EDSL.Controls.Tree.NodeControls.NodeComboBox()
        Me.tcDemandSystem = New EDSL.Controls.Tree.TreeColumn()
        Me.tcDemandType = New EDSL.Controls.Tree.TreeColumn()
        Me.nodDemandIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodDemandName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodDemandType = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ContextMenuBE.SuspendLayout()
        Me.ContextMenuDC.SuspendLayout()
        Me.ContextMenuSourceSet.SuspendLayout()
        Me.ContextMenuRefBuild.SuspendLayout()
        Me.WizardPageBase1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.WizardPageBase2.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.WizardPageBase3.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.WizardPageBase4.SuspendLayout()
        Me.WizardPageBase5.SuspendLayout()
        Me.WizardPageBase6.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.WizardPageBase7.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.WizardPageBase9.SuspendLayout()
        Me.tlpHVACSetup.SuspendLayout()
        Me.flpActive.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.flpButtons.SuspendLayout()
        Me.WizardPageBase10.SuspendLayout()
        Me.tlpTabControlHider.SuspendLayout()
        Me.tcBRUCKL.SuspendLayout()
        Me.TabGeneral.SuspendLayout()
        Me.TabProjDetails.SuspendLayout()
        Me.TabCertDetails.SuspendLayout()
        Me.TabEmployerDetails.SuspendLayout()
        Me.TabAirConditioningQuestionaire.SuspendLayout()
        Me.TabRecommendations.SuspendLayout()
        Me.tlpRecommendations.SuspendLayout()
        Me.WizardPageBase8.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuBE
        '
        Me.ContextMenuBE.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBEWalls, Me.mnuBECurtainWall, Me.mnuBEWin, Me.mnuBEFloors, Me.mnuBERoof, Me.mnuBERooflights, Me.mnuBERoofWin, Me.ToolStripSeparator1, Me.mnuBEIntWalls, Me.mnuBEIntWin, Me.mnuBEIntFloors, Me.ToolStripSeparator2, Me.mnuBEPedDoors, Me.mnuBEDisplayWin, Me.mnuBEVehAccDoors, Me.mnuBEHUEDoors, Me.ToolStripSeparator3, Me.mnuBEUnassigned})
        Me.ContextMenuBE.Name = "ContextMenuBE"
        Me.ContextMenuBE.Size = New System.Drawing.Size(220, 352)
        '
        'mnuBEWalls
        '
        Me.mnuBEWalls.Name = "mnuBEWalls"
        Me.mnuBEWalls.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEWalls.Text = "External Walls"
        '
        'mnuBECurtainWall
        '
        Me.mnuBECurtainWall.Name = "mnuBECurtainWall"
        Me.mnuBECurtainWall.Size = New System.Drawing.Size(219, 22)
        Me.mnuBECurtainWall.Text = "Curtain Walling"
        '
        'mnuBEWin
        '
        Me.mnuBEWin.Name = "mnuBEWin"
        Me.mnuBEWin.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEWin.Text = "Windows"
        '
        'mnuBEFloors
        '
        Me.mnuBEFloors.Name = "mnuBEFloors"
        Me.mnuBEFloors.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEFloors.Text = "Exposed and Ground Floors"
        '
        'mnuBERoof
        '
        Me.mnuBERoof.Name = "mnuBERoof"
        Me.mnuBERoof.Size = New System.Drawing.Size(219, 22)
        Me.mnuBERoof.Text = "Roof"
        '
        'mnuBERooflights
        '
        Me.mnuBERooflights.Name = "mnuBERooflights"
        Me.mnuBERooflights.Size = New System.Drawing.Size(219, 22)
        Me.mnuBERooflights.Text = "Rooflights"
        '
        'mnuBERoofWin
        '
        Me.mnuBERoofWin.Name = "mnuBERoofWin"
        Me.mnuBERoofWin.Size = New System.Drawing.Size(219, 22)
        Me.mnuBERoofWin.Text = "Roof Windows"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(216, 6)
        '
        'mnuBEIntWalls
        '
        Me.mnuBEIntWalls.Name = "mnuBEIntWalls"
        Me.mnuBEIntWalls.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEIntWalls.Text = "Internal Walls"
        '
        'mnuBEIntWin
        '
        Me.mnuBEIntWin.Name = "mnuBEIntWin"
        Me.mnuBEIntWin.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEIntWin.Text = "Internal Windows"
        '
        'mnuBEIntFloors
        '
        Me.mnuBEIntFloors.Name = "mnuBEIntFloors"
        Me.mnuBEIntFloors.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEIntFloors.Text = "Internal Floors"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(216, 6)
        '
        'mnuBEPedDoors
        '
        Me.mnuBEPedDoors.Name = "mnuBEPedDoors"
        Me.mnuBEPedDoors.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEPedDoors.Text = "Pedestrian Doors"
        '
        'mnuBEDisplayWin
        '
        Me.mnuBEDisplayWin.Name = "mnuBEDisplayWin"
        Me.mnuBEDisplayWin.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEDisplayWin.Text = "Display Windows"
        '
        'mnuBEVehAccDoors
        '
        Me.mnuBEVehAccDoors.Name = "mnuBEVehAccDoors"
        Me.mnuBEVehAccDoors.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEVehAccDoors.Text = "Vehicle Access Doors"
        '
        'mnuBEHUEDoors
        '
        Me.mnuBEHUEDoors.Name = "mnuBEHUEDoors"
        Me.mnuBEHUEDoors.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEHUEDoors.Text = "High Usage Entrance Doors"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(216, 6)
        '
        'mnuBEUnassigned
        '
        Me.mnuBEUnassigned.Name = "mnuBEUnassigned"
        Me.mnuBEUnassigned.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEUnassigned.Text = "Unassigned"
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
        Me.imgList.Images.SetKeyName(5, "star")
        Me.imgList.Images.SetKeyName(6, "warning")
        Me.imgList.Images.SetKeyName(7, "error")
        Me.imgList.Images.SetKeyName(8, "info")
        Me.imgList.Images.SetKeyName(9, "ok")
        Me.imgList.Images.SetKeyName(10, "bad")
        '
        'ContextMenuDC
        '
        Me.ContextMenuDC.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NoneToolStripMenuItem, Me.ControlBasedOnOccupancyDensityToolStripMenuItem, Me.ControlBasedOnGasSensorToolStripMenuItem, Me.EnhancedNaturalVentilationToolStripMenuItem})
        Me.ContextMenuDC.Name = "ContextMenuDC"
        Me.ContextMenuDC.Size = New System.Drawing.Size(268, 92)
        '
        'NoneToolStripMenuItem
        '
        Me.NoneToolStripMenuItem.Name = "NoneToolStripMenuItem"
        Me.NoneToolStripMenuItem.Size = New System.Drawing.Size(267, 22)
        Me.NoneToolStripMenuItem.Text = "None"
        '
        'ControlBasedOnOccupancyDensityToolStripMenuItem
        '
        Me.ControlBasedOnOccupancyDensityToolStripMenuItem.Name = "ControlBasedOnOccupancyDensityToolStripMenuItem"
        Me.ControlBasedOnOccupancyDensityToolStripMenuItem.Size = New System.Drawing.Size(267, 22)
        Me.ControlBasedOnOccupancyDensityToolStripMenuItem.Text = "Control based on occupancy density"
        '
        'ControlBasedOnGasSensorToolStripMenuItem
        '
        Me.ControlBasedOnGasSensorToolStripMenuItem.Name = "ControlBasedOnGasSensorToolStripMenuItem"
        Me.ControlBasedOnGasSensorToolStripMenuItem.Size = New System.Drawing.Size(267, 22)
        Me.ControlBasedOnGasSensorToolStripMenuItem.Text = "Control based on gas sensor"
        '
        'EnhancedNaturalVentilationToolStripMenuItem
        '
        Me.EnhancedNaturalVentilationToolStripMenuItem.Name = "EnhancedNaturalVentilationToolStripMenuItem"
        Me.EnhancedNaturalVentilationToolStripMenuItem.Size = New System.Drawing.Size(267, 22)
        Me.EnhancedNaturalVentilationToolStripMenuItem.Text = "Enhanced natural ventilation"
        '
        'ContextMenuSourceSet
        '
        Me.ContextMenuSourceSet.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpdateSourceTBDToolStripMenuItem, Me.ToolStripSeparator4, Me.ReExportAndMergeToolStripMenuItem, Me.UseActualSourceTBDToolStripMenuItem, Me.SelectExistingTBDToolStripMenuItem, Me.ToolStripSeparator5, Me.AddPCMToolStripMenuItem, Me.RemovePCMToolStripMenuItem})
        Me.ContextMenuSourceSet.Name = "ContextMenuSourceSet"
        Me.ContextMenuSourceSet.Size = New System.Drawing.Size(231, 148)
        '
        'UpdateSourceTBDToolStripMenuItem
        '
        Me.UpdateSourceTBDToolStripMenuItem.Name = "UpdateSourceTBDToolStripMenuItem"
        Me.UpdateSourceTBDToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.UpdateSourceTBDToolStripMenuItem.Text = "Update Source TBD File"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(227, 6)
        '
        'ReExportAndMergeToolStripMenuItem
        '
        Me.ReExportAndMergeToolStripMenuItem.Name = "ReExportAndMergeToolStripMenuItem"
        Me.ReExportAndMergeToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.ReExportAndMergeToolStripMenuItem.Text = "Re Export and Merge"
        '
        'UseActualSourceTBDToolStripMenuItem
        '
        Me.UseActualSourceTBDToolStripMenuItem.Name = "UseActualSourceTBDToolStripMenuItem"
        Me.UseActualSourceTBDToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.UseActualSourceTBDToolStripMenuItem.Text = "Use Actual Source TBD"
        '
        'SelectExistingTBDToolStripMenuItem
        '
        Me.SelectExistingTBDToolStripMenuItem.Name = "SelectExistingTBDToolStripMenuItem"
        Me.SelectExistingTBDToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.SelectExistingTBDToolStripMenuItem.Text = "Select Existing TBD"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(227, 6)
        '
        'AddPCMToolStripMenuItem
        '
        Me.AddPCMToolStripMenuItem.Name = "AddPCMToolStripMenuItem"
        Me.AddPCMToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.AddPCMToolStripMenuItem.Text = "Add PCM Source TBD File"
        '
        'RemovePCMToolStripMenuItem
        '
        Me.RemovePCMToolStripMenuItem.Name = "RemovePCMToolStripMenuItem"
        Me.RemovePCMToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.RemovePCMToolStripMenuItem.Text = "Remove PCM Source TBD File"
        '
        'ContextMenuRefBuild
        '
        Me.ContextMenuRefBuild.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlacesOfAssemblyOfficeShopToolStripMenuItem, Me.ResidentalToolStripMenuItem, Me.IndustrialAndStorageToolStripMenuItem})
        Me.ContextMenuRefBuild.Name = "ContextMenuRefBuild"
        Me.ContextMenuRefBuild.Size = New System.Drawing.Size(249, 70)
        '
        'PlacesOfAssemblyOfficeShopToolStripMenuItem
        '
        Me.PlacesOfAssemblyOfficeShopToolStripMenuItem.Name = "PlacesOfAssemblyOfficeShopToolStripMenuItem"
        Me.PlacesOfAssemblyOfficeShopToolStripMenuItem.Size = New System.Drawing.Size(248, 22)
        Me.PlacesOfAssemblyOfficeShopToolStripMenuItem.Text = "Places Of Assembly, Office, Shop"
        '
        'ResidentalToolStripMenuItem
        '
        Me.ResidentalToolStripMenuItem.Name = "ResidentalToolStripMenuItem"
        Me.ResidentalToolStripMenuItem.Size = New System.Drawing.Size(248, 22)
        Me.ResidentalToolStripMenuItem.Text = "Residental"
        '
        'IndustrialAndStorageToolStripMenuItem
        '
        Me.IndustrialAndStorageToolStripMenuItem.Name = "IndustrialAndStorageToolStripMenuItem"
        Me.IndustrialAndStorageToolStripMenuItem.Size = New System.Drawing.Size(248, 22)
        Me.IndustrialAndStorageToolStripMenuItem.Text = "Industrial and Storage"
        '
        'WizardForm1
        '
        Me.WizardForm1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardForm1.Location = New System.Drawing.Point(0, 0)
        Me.WizardForm1.Name = "WizardForm1"
        Me.WizardForm1.PageIndex = 8
        Me.WizardForm1.Pages.AddRange(New EDSL.Controls.Wizard.WizardPageBase() {Me.WizardPageBase1, Me.WizardPageBase2, Me.WizardPageBase3, Me.WizardPageBase4, Me.WizardPageBase5, Me.WizardPageBase6, Me.WizardPageBase7, Me.WizardPageBase9, Me.WizardPageBase10, Me.WizardPageBase8})
        Me.WizardForm1.Size = New System.Drawing.Size(779, 680)
        Me.WizardForm1.TabIndex = 0
        '
        'WizardPageBase1
        '
        Me.WizardPageBase1.Controls.Add(Me.TableLayoutPanel1)
        Me.WizardPageBase1.Description = "Add Source TBD File(s) to the listbox. Right click on a source TBD file in the l" &
    "istbox for more options."
        Me.WizardPageBase1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase1.Index = 0
        Me.WizardPageBase1.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase1.Name = "WizardPageBase1"
        Me.WizardPageBase1.Size = New System.Drawing.Size(763, 569)
        Me.WizardPageBase1.TabIndex = 0
        Me.WizardPageBase1.Title = "Select Source TBD File(s)"
        Me.WizardPageBase1.WizardPageParent = Me.WizardForm1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 90.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ProgressBar1, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.tvaSourceTBD, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProg, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.tvwRpt, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblRpt, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSourceTBD, 2, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 132.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(763, 569)
        Me.TableLayoutPanel1.TabIndex = 15
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(36, 172)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(599, 20)
        Me.ProgressBar1.TabIndex = 11
        '
        'tvaSourceTBD
        '
        Me.tvaSourceTBD.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvaSourceTBD.BackColor = System.Drawing.SystemColors.Window
        Me.tvaSourceTBD.Columns.Add(Me.tcSource)
        Me.tvaSourceTBD.Columns.Add(Me.tcNotionalSource)
        Me.tvaSourceTBD.Columns.Add(Me.tcPCMSource)
        Me.TableLayoutPanel1.SetColumnSpan(Me.tvaSourceTBD, 2)
        Me.tvaSourceTBD.DefaultToolTipProvider = Nothing
        Me.tvaSourceTBD.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaSourceTBD.FullRowSelect = True
        Me.tvaSourceTBD.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaSourceTBD.Location = New System.Drawing.Point(36, 38)
        Me.tvaSourceTBD.Model = Nothing
        Me.tvaSourceTBD.Name = "tvaSourceTBD"
        Me.tvaSourceTBD.NodeControls.Add(Me.ncTBDIcon)
        Me.tvaSourceTBD.NodeControls.Add(Me.ncSourceTextBox)
        Me.tvaSourceTBD.NodeControls.Add(Me.ncNotionalTextBox)
        Me.tvaSourceTBD.NodeControls.Add(Me.ncPCMTextBox)
        Me.tvaSourceTBD.SelectedNode = Nothing
        Me.tvaSourceTBD.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaSourceTBD.ShowLines = False
        Me.tvaSourceTBD.Size = New System.Drawing.Size(689, 126)
        Me.tvaSourceTBD.TabIndex = 13
        Me.tvaSourceTBD.Text = "Source TBD Files"
        Me.tvaSourceTBD.UseColumns = True
        '
        'tcSource
        '
        Me.tcSource.Header = "Source TBD File"
        Me.tcSource.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcSource.TooltipText = Nothing
        Me.tcSource.Width = 300
        '
        'tcNotionalSource
        '
        Me.tcNotionalSource.Header = "Notional Source TBD File"
        Me.tcNotionalSource.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcNotionalSource.TooltipText = Nothing
        Me.tcNotionalSource.Width = 150
        '
        'tcPCMSource
        '
        Me.tcPCMSource.Header = "PCM Source TBD File"
        Me.tcPCMSource.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcPCMSource.TooltipText = Nothing
        Me.tcPCMSource.Width = 115
        '
        'ncTBDIcon
        '
        Me.ncTBDIcon.DataPropertyName = "Image"
        Me.ncTBDIcon.LeftMargin = 1
        Me.ncTBDIcon.ParentColumn = Me.tcSource
        '
        'ncSourceTextBox
        '
        Me.ncSourceTextBox.DataPropertyName = "SourceTBDFile"
        Me.ncSourceTextBox.EditEnabled = False
        Me.ncSourceTextBox.IncrementalSearchEnabled = True
        Me.ncSourceTextBox.LeftMargin = 3
        Me.ncSourceTextBox.ParentColumn = Me.tcSource
        Me.ncSourceTextBox.Trimming = System.Drawing.StringTrimming.EllipsisPath
        '
        'ncNotionalTextBox
        '
        Me.ncNotionalTextBox.DataPropertyName = "NotionalSourceTBDFile"
        Me.ncNotionalTextBox.EditEnabled = False
        Me.ncNotionalTextBox.IncrementalSearchEnabled = True
        Me.ncNotionalTextBox.LeftMargin = 3
        Me.ncNotionalTextBox.ParentColumn = Me.tcNotionalSource
        Me.ncNotionalTextBox.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'ncPCMTextBox
        '
        Me.ncPCMTextBox.DataPropertyName = "PCMSourceTBDFile"
        Me.ncPCMTextBox.EditEnabled = False
        Me.ncPCMTextBox.IncrementalSearchEnabled = True
        Me.ncPCMTextBox.LeftMargin = 3
        Me.ncPCMTextBox.ParentColumn = Me.tcPCMSource
        Me.ncPCMTextBox.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'lblProg
        '
        Me.lblProg.AutoSize = True
        Me.lblProg.Location = New System.Drawing.Point(36, 198)
        Me.lblProg.Name = "lblProg"
        Me.lblProg.Size = New System.Drawing.Size(54, 13)
        Me.lblProg.TabIndex = 15
        Me.lblProg.Text = "[Progress]"
        '
        'tvwRpt
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.tvwRpt, 2)
        Me.tvwRpt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwRpt.ImageIndex = 0
        Me.tvwRpt.ImageList = Me.imgList
        Me.tvwRpt.Location = New System.Drawing.Point(36, 265)
        Me.tvwRpt.Name = "tvwRpt"
        Me.tvwRpt.SelectedImageIndex = 0
        Me.tvwRpt.ShowLines = False
        Me.tvwRpt.Size = New System.Drawing.Size(689, 266)
        Me.tvwRpt.TabIndex = 16
        '
        'lblRpt
        '
        Me.lblRpt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblRpt.AutoSize = True
        Me.lblRpt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRpt.Location = New System.Drawing.Point(36, 249)
        Me.lblRpt.Name = "lblRpt"
        Me.lblRpt.Size = New System.Drawing.Size(88, 13)
        Me.lblRpt.TabIndex = 17
        Me.lblRpt.Text = "Import Report:"
        '
        'btnSourceTBD
        '
        Me.btnSourceTBD.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnSourceTBD.Location = New System.Drawing.Point(647, 172)
        Me.btnSourceTBD.Name = "btnSourceTBD"
        Me.btnSourceTBD.Size = New System.Drawing.Size(71, 23)
        Me.btnSourceTBD.TabIndex = 8
        Me.btnSourceTBD.Text = "Add tbd..."
        Me.btnSourceTBD.UseVisualStyleBackColor = True
        '
        'WizardPageBase2
        '
        Me.WizardPageBase2.Controls.Add(Me.TableLayoutPanel4)
        Me.WizardPageBase2.Description = "Select building regulation and category."
        Me.WizardPageBase2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase2.Index = 1
        Me.WizardPageBase2.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase2.Name = "WizardPageBase2"
        Me.WizardPageBase2.Size = New System.Drawing.Size(763, 569)
        Me.WizardPageBase2.TabIndex = 0
        Me.WizardPageBase2.Title = "Building Regulation and Building Category"
        Me.WizardPageBase2.WizardPageParent = Me.WizardForm1
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 3
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37.5!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 62.5!))
        Me.TableLayoutPanel4.Controls.Add(Me.cmbModularADL2T3, 1, 10)
        Me.TableLayoutPanel4.Controls.Add(Me.cmbModularYears, 1, 9)
        Me.TableLayoutPanel4.Controls.Add(Me.chkModular, 1, 8)
        Me.TableLayoutPanel4.Controls.Add(Me.cmbElecPowerFactor, 1, 7)
        Me.TableLayoutPanel4.Controls.Add(Me.chkHVACMonitoring, 1, 6)
        Me.TableLayoutPanel4.Controls.Add(Me.chkLightMetering, 1, 5)
        Me.TableLayoutPanel4.Controls.Add(Me.chkAccreditedConstructions, 1, 4)
        Me.TableLayoutPanel4.Controls.Add(Me.chkDoPartL, 1, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.chkDoEPC, 2, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.cmbCountry, 1, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.txtNCMVersion, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.lblModularADL2T3, 0, 10)
        Me.TableLayoutPanel4.Controls.Add(Me.lblModularYears, 0, 9)
        Me.TableLayoutPanel4.Controls.Add(Me.Label30, 0, 7)
        Me.TableLayoutPanel4.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.tvaRefBuild, 1, 11)
        Me.TableLayoutPanel4.Controls.Add(Me.lblRefBuild, 0, 11)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 13
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(763, 569)
        Me.TableLayoutPanel4.TabIndex = 22
        '
        'cmbModularADL2T3
        '
        Me.cmbModularADL2T3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TableLayoutPanel4.SetColumnSpan(Me.cmbModularADL2T3, 2)
        Me.cmbModularADL2T3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModularADL2T3.FormattingEnabled = True
        Me.cmbModularADL2T3.Location = New System.Drawing.Point(251, 326)
        Me.cmbModularADL2T3.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.cmbModularADL2T3.Name = "cmbModularADL2T3"
        Me.cmbModularADL2T3.Size = New System.Drawing.Size(286, 21)
        Me.cmbModularADL2T3.TabIndex = 11
        Me.cmbModularADL2T3.Visible = False
        '
        'cmbModularYears
        '
        Me.cmbModularYears.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TableLayoutPanel4.SetColumnSpan(Me.cmbModularYears, 2)
        Me.cmbModularYears.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModularYears.FormattingEnabled = True
        Me.cmbModularYears.Location = New System.Drawing.Point(251, 292)
        Me.cmbModularYears.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.cmbModularYears.Name = "cmbModularYears"
        Me.cmbModularYears.Size = New System.Drawing.Size(286, 21)
        Me.cmbModularYears.TabIndex = 9
        Me.cmbModularYears.Visible = False
        '
        'chkModular
        '
        Me.chkModular.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkModular.AutoSize = True
        Me.TableLayoutPanel4.SetColumnSpan(Me.chkModular, 2)
        Me.chkModular.Location = New System.Drawing.Point(251, 262)
        Me.chkModular.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.chkModular.Name = "chkModular"
        Me.chkModular.Size = New System.Drawing.Size(127, 17)
        Me.chkModular.TabIndex = 10
        Me.chkModular.Text = "Modular and Portable"
        Me.chkModular.UseVisualStyleBackColor = True
        '
        'cmbElecPowerFactor
        '
        Me.cmbElecPowerFactor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TableLayoutPanel4.SetColumnSpan(Me.cmbElecPowerFactor, 2)
        Me.cmbElecPowerFactor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbElecPowerFactor.FormattingEnabled = True
        Me.cmbElecPowerFactor.Location = New System.Drawing.Point(251, 228)
        Me.cmbElecPowerFactor.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.cmbElecPowerFactor.Name = "cmbElecPowerFactor"
        Me.cmbElecPowerFactor.Size = New System.Drawing.Size(289, 21)
        Me.cmbElecPowerFactor.TabIndex = 7
        '
        'chkHVACMonitoring
        '
        Me.chkHVACMonitoring.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkHVACMonitoring.AutoSize = True
        Me.TableLayoutPanel4.SetColumnSpan(Me.chkHVACMonitoring, 2)
        Me.chkHVACMonitoring.Location = New System.Drawing.Point(251, 198)
        Me.chkHVACMonitoring.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.chkHVACMonitoring.Name = "chkHVACMonitoring"
        Me.chkHVACMonitoring.Size = New System.Drawing.Size(278, 17)
        Me.chkHVACMonitoring.TabIndex = 16
        Me.chkHVACMonitoring.Text = "HVAC Monitoring with warning for out of range values"
        Me.chkHVACMonitoring.UseVisualStyleBackColor = True
        Me.chkHVACMonitoring.Visible = False
        '
        'chkLightMetering
        '
        Me.chkLightMetering.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkLightMetering.AutoSize = True
        Me.TableLayoutPanel4.SetColumnSpan(Me.chkLightMetering, 2)
        Me.chkLightMetering.Location = New System.Drawing.Point(251, 168)
        Me.chkLightMetering.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.chkLightMetering.Name = "chkLightMetering"
        Me.chkLightMetering.Size = New System.Drawing.Size(284, 17)
        Me.chkLightMetering.TabIndex = 6
        Me.chkLightMetering.Text = "Light Metering with warnings about out-of-range values"
        Me.chkLightMetering.UseVisualStyleBackColor = True
        '
        'chkAccreditedConstructions
        '
        Me.chkAccreditedConstructions.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkAccreditedConstructions.AutoSize = True
        Me.TableLayoutPanel4.SetColumnSpan(Me.chkAccreditedConstructions, 2)
        Me.chkAccreditedConstructions.Location = New System.Drawing.Point(251, 138)
        Me.chkAccreditedConstructions.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.chkAccreditedConstructions.Name = "chkAccreditedConstructions"
        Me.chkAccreditedConstructions.Size = New System.Drawing.Size(143, 17)
        Me.chkAccreditedConstructions.TabIndex = 21
        Me.chkAccreditedConstructions.Text = "Accredited constructions"
        Me.chkAccreditedConstructions.UseVisualStyleBackColor = True
        '
        'chkDoPartL
        '
        Me.chkDoPartL.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkDoPartL.AutoSize = True
        Me.chkDoPartL.Location = New System.Drawing.Point(251, 88)
        Me.chkDoPartL.Margin = New System.Windows.Forms.Padding(3, 3, 3, 30)
        Me.chkDoPartL.Name = "chkDoPartL"
        Me.chkDoPartL.Size = New System.Drawing.Size(60, 17)
        Me.chkDoPartL.TabIndex = 19
        Me.chkDoPartL.Text = "Part L2"
        Me.chkDoPartL.UseVisualStyleBackColor = True
        '
        'chkDoEPC
        '
        Me.chkDoEPC.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkDoEPC.AutoSize = True
        Me.chkDoEPC.Location = New System.Drawing.Point(351, 88)
        Me.chkDoEPC.Margin = New System.Windows.Forms.Padding(3, 3, 3, 30)
        Me.chkDoEPC.Name = "chkDoEPC"
        Me.chkDoEPC.Size = New System.Drawing.Size(47, 17)
        Me.chkDoEPC.TabIndex = 20
        Me.chkDoEPC.Text = "EPC"
        Me.chkDoEPC.UseVisualStyleBackColor = True
        '
        'cmbCountry
        '
        Me.cmbCountry.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TableLayoutPanel4.SetColumnSpan(Me.cmbCountry, 2)
        Me.cmbCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCountry.FormattingEnabled = True
        Me.cmbCountry.Location = New System.Drawing.Point(251, 54)
        Me.cmbCountry.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.cmbCountry.Name = "cmbCountry"
        Me.cmbCountry.Size = New System.Drawing.Size(289, 21)
        Me.cmbCountry.TabIndex = 17
        '
        'txtNCMVersion
        '
        Me.txtNCMVersion.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtNCMVersion.Location = New System.Drawing.Point(251, 21)
        Me.txtNCMVersion.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.txtNCMVersion.Name = "txtNCMVersion"
        Me.txtNCMVersion.ReadOnly = True
        Me.txtNCMVersion.Size = New System.Drawing.Size(94, 20)
        Me.txtNCMVersion.TabIndex = 3
        '
        'lblModularADL2T3
        '
        Me.lblModularADL2T3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblModularADL2T3.AutoSize = True
        Me.lblModularADL2T3.Location = New System.Drawing.Point(140, 330)
        Me.lblModularADL2T3.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.lblModularADL2T3.Name = "lblModularADL2T3"
        Me.lblModularADL2T3.Size = New System.Drawing.Size(105, 13)
        Me.lblModularADL2T3.TabIndex = 13
        Me.lblModularADL2T3.Text = "Date of Manufacture"
        Me.lblModularADL2T3.Visible = False
        '
        'lblModularYears
        '
        Me.lblModularYears.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblModularYears.AutoSize = True
        Me.lblModularYears.Location = New System.Drawing.Point(139, 296)
        Me.lblModularYears.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.lblModularYears.Name = "lblModularYears"
        Me.lblModularYears.Size = New System.Drawing.Size(106, 13)
        Me.lblModularYears.TabIndex = 12
        Me.lblModularYears.Text = "Planned Time of Use"
        Me.lblModularYears.Visible = False
        '
        'Label30
        '
        Me.Label30.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(127, 232)
        Me.Label30.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(118, 13)
        Me.Label30.TabIndex = 8
        Me.Label30.Text = "Electricity Power Factor"
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(202, 58)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Country"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(176, 24)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "NCM Version"
        '
        'tvaRefBuild
        '
        Me.tvaRefBuild.BackColor = System.Drawing.SystemColors.Window
        Me.tvaRefBuild.Columns.Add(Me.tcRefSourceTBD)
        Me.tvaRefBuild.Columns.Add(Me.tcRefType)
        Me.TableLayoutPanel4.SetColumnSpan(Me.tvaRefBuild, 2)
        Me.tvaRefBuild.DefaultToolTipProvider = Nothing
        Me.tvaRefBuild.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaRefBuild.FullRowSelect = True
        Me.tvaRefBuild.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaRefBuild.Location = New System.Drawing.Point(251, 360)
        Me.tvaRefBuild.Model = Nothing
        Me.tvaRefBuild.Name = "tvaRefBuild"
        Me.tvaRefBuild.NodeControls.Add(Me.TBDIcon)
        Me.tvaRefBuild.NodeControls.Add(Me.SourceTBDName)
        Me.tvaRefBuild.NodeControls.Add(Me.ReferenceType)
        Me.tvaRefBuild.SelectedNode = Nothing
        Me.tvaRefBuild.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaRefBuild.Size = New System.Drawing.Size(423, 130)
        Me.tvaRefBuild.TabIndex = 22
        Me.tvaRefBuild.Text = "TreeViewAdv1"
        Me.tvaRefBuild.UseColumns = True
        '
        'tcRefSourceTBD
        '
        Me.tcRefSourceTBD.Header = "Source TBD File"
        Me.tcRefSourceTBD.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcRefSourceTBD.TooltipText = Nothing
        Me.tcRefSourceTBD.Width = 205
        '
        'tcRefType
        '
        Me.tcRefType.Header = "Reference Building Type"
        Me.tcRefType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcRefType.TooltipText = Nothing
        Me.tcRefType.Width = 205
        '
        'TBDIcon
        '
        Me.TBDIcon.DataPropertyName = "Image"
        Me.TBDIcon.LeftMargin = 1
        Me.TBDIcon.ParentColumn = Me.tcRefSourceTBD
        '
        'SourceTBDName
        '
        Me.SourceTBDName.DataPropertyName = "SourceTBDName"
        Me.SourceTBDName.EditEnabled = False
        Me.SourceTBDName.IncrementalSearchEnabled = True
        Me.SourceTBDName.LeftMargin = 3
        Me.SourceTBDName.ParentColumn = Me.tcRefSourceTBD
        '
        'ReferenceType
        '
        Me.ReferenceType.DataPropertyName = "ReferenceType"
        Me.ReferenceType.EditEnabled = False
        Me.ReferenceType.IncrementalSearchEnabled = True
        Me.ReferenceType.LeftMargin = 3
        Me.ReferenceType.ParentColumn = Me.tcRefType
        '
        'lblRefBuild
        '
        Me.lblRefBuild.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblRefBuild.AutoSize = True
        Me.lblRefBuild.Location = New System.Drawing.Point(148, 418)
        Me.lblRefBuild.Name = "lblRefBuild"
        Me.lblRefBuild.Size = New System.Drawing.Size(97, 13)
        Me.lblRefBuild.TabIndex = 23
        Me.lblRefBuild.Text = "Reference Building"
        '
        'WizardPageBase3
        '
        Me.WizardPageBase3.Controls.Add(Me.SplitContainer2)
        Me.WizardPageBase3.Description = "Set the Actual Building Air Permeability."
        Me.WizardPageBase3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase3.Index = 2
        Me.WizardPageBase3.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase3.Name = "WizardPageBase3"
        Me.WizardPageBase3.Size = New System.Drawing.Size(763, 569)
        Me.WizardPageBase3.TabIndex = 0
        Me.WizardPageBase3.Title = "Air Permeability"
        Me.WizardPageBase3.WizardPageParent = Me.WizardForm1
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.TableLayoutPanel5)
        Me.SplitContainer2.Panel1MinSize = 0
        Me.SplitContainer2.Panel2Collapsed = True
        Me.SplitContainer2.Panel2MinSize = 0
        Me.SplitContainer2.Size = New System.Drawing.Size(763, 569)
        Me.SplitContainer2.SplitterDistance = 500
        Me.SplitContainer2.TabIndex = 7
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 1
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.Label6, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.tvaInfiltration, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.chkAirPermCheck, 0, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 3
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(763, 569)
        Me.TableLayoutPanel5.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 527)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3, 3, 3, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(272, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "* Building as defined in CIBSE Guide A Infiltration Tables"
        '
        'tvaInfiltration
        '
        Me.tvaInfiltration.BackColor = System.Drawing.SystemColors.Window
        Me.tvaInfiltration.Columns.Add(Me.tcInfTBDSource)
        Me.tvaInfiltration.Columns.Add(Me.tcInfDescription)
        Me.tvaInfiltration.Columns.Add(Me.tcInfAirPerm)
        Me.tvaInfiltration.Columns.Add(Me.tcInfACH)
        Me.tvaInfiltration.DefaultToolTipProvider = Nothing
        Me.tvaInfiltration.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaInfiltration.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaInfiltration.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaInfiltration.Location = New System.Drawing.Point(3, 59)
        Me.tvaInfiltration.Model = Nothing
        Me.tvaInfiltration.Name = "tvaInfiltration"
        Me.tvaInfiltration.NodeControls.Add(Me.NodeInfIcon)
        Me.tvaInfiltration.NodeControls.Add(Me.NodeInfTBDSource)
        Me.tvaInfiltration.NodeControls.Add(Me.NodeInfDescription)
        Me.tvaInfiltration.NodeControls.Add(Me.NodeInfAirPerm)
        Me.tvaInfiltration.NodeControls.Add(Me.NodeInfACH)
        Me.tvaInfiltration.SelectedNode = Nothing
        Me.tvaInfiltration.Size = New System.Drawing.Size(757, 449)
        Me.tvaInfiltration.TabIndex = 6
        Me.tvaInfiltration.Text = "TreeViewAdv1"
        Me.tvaInfiltration.UseColumns = True
        '
        'tcInfTBDSource
        '
        Me.tcInfTBDSource.Header = "Source TBD File"
        Me.tcInfTBDSource.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcInfTBDSource.TooltipText = Nothing
        Me.tcInfTBDSource.Width = 160
        '
        'tcInfDescription
        '
        Me.tcInfDescription.Header = "Description *"
        Me.tcInfDescription.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcInfDescription.TooltipText = Nothing
        Me.tcInfDescription.Width = 290
        '
        'tcInfAirPerm
        '
        Me.tcInfAirPerm.Header = "Air Permeability (m3/h.m2)"
        Me.tcInfAirPerm.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcInfAirPerm.TooltipText = Nothing
        Me.tcInfAirPerm.Width = 140
        '
        'tcInfACH
        '
        Me.tcInfACH.Header = "Infiltration (ACH)"
        Me.tcInfACH.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcInfACH.TooltipText = Nothing
        Me.tcInfACH.Width = 140
        '
        'NodeInfIcon
        '
        Me.NodeInfIcon.DataPropertyName = "Image"
        Me.NodeInfIcon.LeftMargin = 1
        Me.NodeInfIcon.ParentColumn = Me.tcInfTBDSource
        '
        'NodeInfTBDSource
        '
        Me.NodeInfTBDSource.DataPropertyName = "SourceTBDName"
        Me.NodeInfTBDSource.EditEnabled = False
        Me.NodeInfTBDSource.IncrementalSearchEnabled = True
        Me.NodeInfTBDSource.LeftMargin = 3
        Me.NodeInfTBDSource.ParentColumn = Me.tcInfTBDSource
        '
        'NodeInfDescription
        '
        Me.NodeInfDescription.DataPropertyName = "GuideADescription"
        Me.NodeInfDescription.EditEnabled = False
        Me.NodeInfDescription.IncrementalSearchEnabled = True
        Me.NodeInfDescription.LeftMargin = 3
        Me.NodeInfDescription.ParentColumn = Me.tcInfDescription
        '
        'NodeInfAirPerm
        '
        Me.NodeInfAirPerm.DataPropertyName = "GetAirPermeability"
        Me.NodeInfAirPerm.EditEnabled = False
        Me.NodeInfAirPerm.IncrementalSearchEnabled = True
        Me.NodeInfAirPerm.LeftMargin = 3
        Me.NodeInfAirPerm.ParentColumn = Me.tcInfAirPerm
        '
        'NodeInfACH
        '
        Me.NodeInfACH.DataPropertyName = "GetACH"
        Me.NodeInfACH.EditEnabled = False
        Me.NodeInfACH.IncrementalSearchEnabled = True
        Me.NodeInfACH.LeftMargin = 3
        Me.NodeInfACH.ParentColumn = Me.tcInfACH
        '
        'chkAirPermCheck
        '
        Me.chkAirPermCheck.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkAirPermCheck.AutoSize = True
        Me.chkAirPermCheck.Location = New System.Drawing.Point(3, 13)
        Me.chkAirPermCheck.Margin = New System.Windows.Forms.Padding(3, 3, 3, 15)
        Me.chkAirPermCheck.Name = "chkAirPermCheck"
        Me.chkAirPermCheck.Size = New System.Drawing.Size(286, 17)
        Me.chkAirPermCheck.TabIndex = 5
        Me.chkAirPermCheck.Text = "Perform compliance check on the air permeability value"
        Me.chkAirPermCheck.UseVisualStyleBackColor = True
        '
        'WizardPageBase4
        '
        Me.WizardPageBase4.Controls.Add(Me.tvaBE)
        Me.WizardPageBase4.Description = "Set the category for the Building Elements used in the model."
        Me.WizardPageBase4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase4.Index = 3
        Me.WizardPageBase4.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase4.Name = "WizardPageBase4"
        Me.WizardPageBase4.Size = New System.Drawing.Size(763, 569)
        Me.WizardPageBase4.TabIndex = 0
        Me.WizardPageBase4.Title = "Building Elements"
        Me.WizardPageBase4.WizardPageParent = Me.WizardForm1
        '
        'tvaBE
        '
        Me.tvaBE.BackColor = System.Drawing.SystemColors.Window
        Me.tvaBE.Columns.Add(Me.TreeColumn13)
        Me.tvaBE.Columns.Add(Me.TreeColumn14)
        Me.tvaBE.DefaultToolTipProvider = Nothing
        Me.tvaBE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaBE.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaBE.FullRowSelect = True
        Me.tvaBE.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaBE.Location = New System.Drawing.Point(0, 0)
        Me.tvaBE.Margin = New System.Windows.Forms.Padding(10)
        Me.tvaBE.Model = Nothing
        Me.tvaBE.Name = "tvaBE"
        Me.tvaBE.NodeControls.Add(Me.NodeIcon1)
        Me.tvaBE.NodeControls.Add(Me.NodeTextBox13)
        Me.tvaBE.NodeControls.Add(Me.NodeTextBox14)
        Me.tvaBE.Padding = New System.Windows.Forms.Padding(10)
        Me.tvaBE.SelectedNode = Nothing
        Me.tvaBE.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaBE.Size = New System.Drawing.Size(763, 569)
        Me.tvaBE.TabIndex = 0
        Me.tvaBE.UseColumns = True
        '
        'TreeColumn13
        '
        Me.TreeColumn13.Header = "Building Elements"
        Me.TreeColumn13.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn13.TooltipText = Nothing
        Me.TreeColumn13.Width = 330
        '
        'TreeColumn14
        '
        Me.TreeColumn14.Header = "Surface Type"
        Me.TreeColumn14.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn14.TooltipText = Nothing
        Me.TreeColumn14.Width = 330
        '
        'NodeIcon1
        '
        Me.NodeIcon1.DataPropertyName = "Image"
        Me.NodeIcon1.LeftMargin = 1
        Me.NodeIcon1.ParentColumn = Me.TreeColumn13
        '
        'NodeTextBox13
        '
        Me.NodeTextBox13.DataPropertyName = "Text"
        Me.NodeTextBox13.EditEnabled = False
        Me.NodeTextBox13.IncrementalSearchEnabled = True
        Me.NodeTextBox13.LeftMargin = 3
        Me.NodeTextBox13.ParentColumn = Me.TreeColumn13
        Me.NodeTextBox13.Trimming = System.Drawing.StringTrimming.EllipsisPath
        '
        'NodeTextBox14
        '
        Me.NodeTextBox14.DataPropertyName = "Type"
        Me.NodeTextBox14.EditEnabled = False
        Me.NodeTextBox14.IncrementalSearchEnabled = True
        Me.NodeTextBox14.LeftMargin = 3
        Me.NodeTextBox14.ParentColumn = Me.TreeColumn14
        Me.NodeTextBox14.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'WizardPageBase5
        '
        Me.WizardPageBase5.Controls.Add(Me.btnUVRefresh)
        Me.WizardPageBase5.Controls.Add(Me.ProgressBar2)
        Me.WizardPageBase5.Controls.Add(Me.lvwUValuesIreland)
        Me.WizardPageBase5.Controls.Add(Me.Label11)
        Me.WizardPageBase5.Controls.Add(Me.lblStep4Label3)
        Me.WizardPageBase5.Controls.Add(Me.lblStep4Label2)
        Me.WizardPageBase5.Controls.Add(Me.Label12)
        Me.WizardPageBase5.Controls.Add(Me.Label10)
        Me.WizardPageBase5.Controls.Add(Me.Label8)
        Me.WizardPageBase5.Controls.Add(Me.lvwUValues)
        Me.WizardPageBase5.Description = "Part L U-Value Check."
        Me.WizardPageBase5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase5.Index = 4
        Me.WizardPageBase5.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase5.Name = "WizardPageBase5"
        Me.WizardPageBase5.Size = New System.Drawing.Size(763, 569)
        Me.WizardPageBase5.TabIndex = 0
        Me.WizardPageBase5.Title = "U-Values"
        Me.WizardPageBase5.WizardPageParent = Me.WizardForm1
        '
        'btnUVRefresh
        '
        Me.btnUVRefresh.Location = New System.Drawing.Point(610, 170)
        Me.btnUVRefresh.Name = "btnUVRefresh"
        Me.btnUVRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnUVRefresh.TabIndex = 4
        Me.btnUVRefresh.Text = "Refresh"
        Me.btnUVRefresh.UseVisualStyleBackColor = True
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(23, 203)
        Me.ProgressBar2.MarqueeAnimationSpeed = 25
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(662, 23)
        Me.ProgressBar2.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar2.TabIndex = 3
        Me.ProgressBar2.Visible = False
        '
        'lvwUValuesIreland
        '
        Me.lvwUValuesIreland.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13})
        Me.lvwUValuesIreland.HideSelection = False
        Me.lvwUValuesIreland.Location = New System.Drawing.Point(23, 3)
        Me.lvwUValuesIreland.Name = "lvwUValuesIreland"
        Me.lvwUValuesIreland.Size = New System.Drawing.Size(315, 177)
        Me.lvwUValuesIreland.TabIndex = 2
        Me.lvwUValuesIreland.UseCompatibleStateImageBehavior = False
        Me.lvwUValuesIreland.View = System.Windows.Forms.View.Details
        Me.lvwUValuesIreland.Visible = False
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Element - Overall heat loss method"
        Me.ColumnHeader11.Width = 180
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "U Max"
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "U Calc"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(377, 233)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(279, 13)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Ui-Calc = Calculated individual element U-Values [W/m²K]"
        '
        'lblStep4Label3
        '
        Me.lblStep4Label3.AutoSize = True
        Me.lblStep4Label3.Location = New System.Drawing.Point(36, 358)
        Me.lblStep4Label3.Name = "lblStep4Label3"
        Me.lblStep4Label3.Size = New System.Drawing.Size(453, 13)
        Me.lblStep4Label3.TabIndex = 1
        Me.lblStep4Label3.Text = "*** Display windows and similar glazing are not required to meet the standard giv" &
    "en in this table."
        '
        'lblStep4Label2
        '
        Me.lblStep4Label2.AutoSize = True
        Me.lblStep4Label2.Location = New System.Drawing.Point(36, 332)
        Me.lblStep4Label2.Name = "lblStep4Label2"
        Me.lblStep4Label2.Size = New System.Drawing.Size(604, 13)
        Me.lblStep4Label2.TabIndex = 1
        Me.lblStep4Label2.Text = "** Automatic U-value check by the tool does not apply to curtain walls whose limit" &
    "ing standards are similar to those for windows."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(37, 307)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(350, 13)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "* There might be more than one surface exceeding the limiting standards."
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(36, 260)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(308, 13)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Ua-Calc = Calculated area-weighted average U-Values [W/m²K]"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(36, 233)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(293, 13)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Ua-Limit = Limiting area-weighted average U-Values [W/m²K]"
        '
        'lvwUValues
        '
        Me.lvwUValues.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader9, Me.ColumnHeader10})
        Me.lvwUValues.HideSelection = False
        Me.lvwUValues.Location = New System.Drawing.Point(23, 3)
        Me.lvwUValues.Name = "lvwUValues"
        Me.lvwUValues.Size = New System.Drawing.Size(662, 161)
        Me.lvwUValues.TabIndex = 0
        Me.lvwUValues.UseCompatibleStateImageBehavior = False
        Me.lvwUValues.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Element"
        Me.ColumnHeader5.Width = 180
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Ua-Limit"
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Ua-Calc"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Ui-Calc"
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Surface where this maximum value occurs *"
        Me.ColumnHeader10.Width = 230
        '
        'WizardPageBase6
        '
        Me.WizardPageBase6.Controls.Add(Me.TableLayoutPanel3)
        Me.WizardPageBase6.Description = "Select the NCM Constructions database to use during model creation."
        Me.WizardPageBase6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase6.Index = 5
        Me.WizardPageBase6.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase6.Name = "WizardPageBase6"
        Me.WizardPageBase6.Size = New System.Drawing.Size(763, 569)
        Me.WizardPageBase6.TabIndex = 0
        Me.WizardPageBase6.Title = "NCM Constructions Database"
        Me.WizardPageBase6.WizardPageParent = Me.WizardForm1
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Label15, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnConOpenDlg, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.txtConDatabasePath, 0, 1)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 2
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 75.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(763, 569)
        Me.TableLayoutPanel3.TabIndex = 3
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label15.Location = New System.Drawing.Point(50, 129)
        Me.Label15.Margin = New System.Windows.Forms.Padding(50, 0, 3, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(630, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "NCM Construction Database (tcd)"
        '
        'btnConOpenDlg
        '
        Me.btnConOpenDlg.Location = New System.Drawing.Point(686, 167)
        Me.btnConOpenDlg.Margin = New System.Windows.Forms.Padding(3, 25, 3, 3)
        Me.btnConOpenDlg.Name = "btnConOpenDlg"
        Me.btnConOpenDlg.Size = New System.Drawing.Size(24, 23)
        Me.btnConOpenDlg.TabIndex = 2
        Me.btnConOpenDlg.Text = "..."
        Me.btnConOpenDlg.UseVisualStyleBackColor = True
        '
        'txtConDatabasePath
        '
        Me.txtConDatabasePath.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtConDatabasePath.Location = New System.Drawing.Point(50, 145)
        Me.txtConDatabasePath.Margin = New System.Windows.Forms.Padding(50, 3, 3, 3)
        Me.txtConDatabasePath.Multiline = True
        Me.txtConDatabasePath.Name = "txtConDatabasePath"
        Me.txtConDatabasePath.Size = New System.Drawing.Size(630, 44)
        Me.txtConDatabasePath.TabIndex = 1
        '
        'WizardPageBase7
        '
        Me.WizardPageBase7.Controls.Add(Me.SplitContainer1)
        Me.WizardPageBase7.Description = "Set the Lighting Control Strategy."
        Me.WizardPageBase7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase7.Index = 6
        Me.WizardPageBase7.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase7.Name = "WizardPageBase7"
        Me.WizardPageBase7.Size = New System.Drawing.Size(763, 569)
        Me.WizardPageBase7.TabIndex = 0
        Me.WizardPageBase7.Title = "Lighting Control"
        Me.WizardPageBase7.WizardPageParent = Me.WizardForm1
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TableLayoutPanel2)
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.AutoScroll = True
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Panel2MinSize = 0
        Me.SplitContainer1.Size = New System.Drawing.Size(763, 569)
        Me.SplitContainer1.SplitterDistance = 353
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 4
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmbZGTFilter, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label4, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.tvaLighting, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnUndo, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnRedo, 3, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(763, 569)
        Me.TableLayoutPanel2.TabIndex = 3
        '
        'cmbZGTFilter
        '
        Me.cmbZGTFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZGTFilter.FormattingEnabled = True
        Me.cmbZGTFilter.Location = New System.Drawing.Point(153, 3)
        Me.cmbZGTFilter.Name = "cmbZGTFilter"
        Me.cmbZGTFilter.Size = New System.Drawing.Size(122, 21)
        Me.cmbZGTFilter.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(31, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(116, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Zone Collection Type Filter"
        '
        'tvaLighting
        '
        Me.tvaLighting.BackColor = System.Drawing.SystemColors.Window
        Me.tvaLighting.Columns.Add(Me.TreeColumn1)
        Me.tvaLighting.Columns.Add(Me.TreeColumn2)
        Me.tvaLighting.Columns.Add(Me.TreeColumn3)
        Me.tvaLighting.Columns.Add(Me.TreeColumn4)
        Me.tvaLighting.Columns.Add(Me.tcLightingEfficiency)
        Me.tvaLighting.Columns.Add(Me.TreeColumn5)
        Me.tvaLighting.Columns.Add(Me.TreeColumn6)
        Me.tvaLighting.Columns.Add(Me.TreeColumn7)
        Me.tvaLighting.Columns.Add(Me.TreeColumn8)
        Me.tvaLighting.Columns.Add(Me.TreeColumn9)
        Me.tvaLighting.Columns.Add(Me.TreeColumn10)
        Me.tvaLighting.Columns.Add(Me.TreeColumn11)
        Me.tvaLighting.Columns.Add(Me.TreeColumn12)
        Me.TableLayoutPanel2.SetColumnSpan(Me.tvaLighting, 4)
        Me.tvaLighting.DefaultToolTipProvider = Nothing
        Me.tvaLighting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvaLighting.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvaLighting.FullRowSelect = True
        Me.tvaLighting.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvaLighting.Location = New System.Drawing.Point(10, 40)
        Me.tvaLighting.Margin = New System.Windows.Forms.Padding(10)
        Me.tvaLighting.Model = Nothing
        Me.tvaLighting.Name = "tvaLighting"
        Me.tvaLighting.NodeControls.Add(Me.NodeIcon2)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox1)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox2)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox3)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox4)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox5)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox6)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox7)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox16)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox8)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox9)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox10)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox11)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox12)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox15)
        Me.tvaLighting.Padding = New System.Windows.Forms.Padding(10)
        Me.tvaLighting.SelectedNode = Nothing
        Me.tvaLighting.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaLighting.Size = New System.Drawing.Size(743, 519)
        Me.tvaLighting.TabIndex = 0
        Me.tvaLighting.Text = "TreeViewAdv1"
        Me.tvaLighting.UseColumns = True
        '
        'TreeColumn1
        '
        Me.TreeColumn1.Header = "Zone"
        Me.TreeColumn1.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn1.TooltipText = Nothing
        Me.TreeColumn1.Width = 180
        '
        'TreeColumn2
        '
        Me.TreeColumn2.Header = "APD"
        Me.TreeColumn2.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn2.TooltipText = Nothing
        '
        'TreeColumn3
        '
        Me.TreeColumn3.Header = "Daylight Control"
        Me.TreeColumn3.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn3.TooltipText = Nothing
        '
        'TreeColumn4
        '
        Me.TreeColumn4.Header = "Lighting Efficacy"
        Me.TreeColumn4.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn4.TooltipText = Nothing
        '
        'tcLightingEfficiency
        '
        Me.tcLightingEfficiency.Header = "Efficiency (W/m2 per 100 Lux)"
        Me.tcLightingEfficiency.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcLightingEfficiency.TooltipText = Nothing
        '
        'TreeColumn5
        '
        Me.TreeColumn5.Header = "Min Lighting Percentage (%)"
        Me.TreeColumn5.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn5.TooltipText = Nothing
        '
        'TreeColumn6
        '
        Me.TreeColumn6.Header = "Daylight Factor"
        Me.TreeColumn6.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn6.TooltipText = Nothing
        '
        'TreeColumn7
        '
        Me.TreeColumn7.Header = "Target Illuminance"
        Me.TreeColumn7.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn7.TooltipText = Nothing
        '
        'TreeColumn8
        '
        Me.TreeColumn8.Header = "Parasitic Power"
        Me.TreeColumn8.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn8.TooltipText = Nothing
        '
        'TreeColumn9
        '
        Me.TreeColumn9.Header = "Photo Cell Sensor is on Timer Clock"
        Me.TreeColumn9.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn9.TooltipText = Nothing
        Me.TreeColumn9.Width = 45
        '
        'TreeColumn10
        '
        Me.TreeColumn10.Header = "Area Cut Off"
        Me.TreeColumn10.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn10.TooltipText = Nothing
        Me.TreeColumn10.Width = 45
        '
        'TreeColumn11
        '
        Me.TreeColumn11.Header = "Display Lighting Efficacy"
        Me.TreeColumn11.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn11.TooltipText = Nothing
        Me.TreeColumn11.Width = 45
        '
        'TreeColumn12
        '
        Me.TreeColumn12.Header = "Automatic Time Switching Control at Zone Level for Display Lighting"
        Me.TreeColumn12.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn12.TooltipText = Nothing
        Me.TreeColumn12.Width = 45
        '
        'NodeIcon2
        '
        Me.NodeIcon2.DataPropertyName = "Image"
        Me.NodeIcon2.LeftMargin = 1
        Me.NodeIcon2.ParentColumn = Me.TreeColumn1
        '
        'NodeTextBox1
        '
        Me.NodeTextBox1.DataPropertyName = "Text"
        Me.NodeTextBox1.EditEnabled = False
        Me.NodeTextBox1.IncrementalSearchEnabled = True
        Me.NodeTextBox1.LeftMargin = 3
        Me.NodeTextBox1.ParentColumn = Me.TreeColumn1
        Me.NodeTextBox1.Trimming = System.Drawing.StringTrimming.EllipsisPath
        '
        'NodeTextBox2
        '
        Me.NodeTextBox2.DataPropertyName = "APD"
        Me.NodeTextBox2.EditEnabled = False
        Me.NodeTextBox2.IncrementalSearchEnabled = True
        Me.NodeTextBox2.LeftMargin = 3
        Me.NodeTextBox2.ParentColumn = Me.TreeColumn2
        Me.NodeTextBox2.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'NodeTextBox3
        '
        Me.NodeTextBox3.DataPropertyName = "DaylightControl"
        Me.NodeTextBox3.EditEnabled = False
        Me.NodeTextBox3.IncrementalSearchEnabled = True
        Me.NodeTextBox3.LeftMargin = 3
        Me.NodeTextBox3.ParentColumn = Me.TreeColumn3
        Me.NodeTextBox3.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'NodeTextBox4
        '
        Me.NodeTextBox4.DataPropertyName = "LampEfficacy"
        Me.NodeTextBox4.EditEnabled = False
        Me.NodeTextBox4.IncrementalSearchEnabled = True
        Me.NodeTextBox4.LeftMargin = 3
        Me.NodeTextBox4.ParentColumn = Me.TreeColumn4
        Me.NodeTextBox4.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'NodeTextBox5
        '
        Me.NodeTextBox5.DataPropertyName = "MinimumPercentage"
        Me.NodeTextBox5.EditEnabled = False
        Me.NodeTextBox5.IncrementalSearchEnabled = True
        Me.NodeTextBox5.LeftMargin = 3
        Me.NodeTextBox5.ParentColumn = Me.TreeColumn5
        Me.NodeTextBox5.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'NodeTextBox6
        '
        Me.NodeTextBox6.DataPropertyName = "DaylightFactor"
        Me.NodeTextBox6.EditEnabled = False
        Me.NodeTextBox6.IncrementalSearchEnabled = True
        Me.NodeTextBox6.LeftMargin = 3
        Me.NodeTextBox6.ParentColumn = Me.TreeColumn6
        Me.NodeTextBox6.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'NodeTextBox7
        '
        Me.NodeTextBox7.DataPropertyName = "TargetIlluminance"
        Me.NodeTextBox7.EditEnabled = False
        Me.NodeTextBox7.IncrementalSearchEnabled = True
        Me.NodeTextBox7.LeftMargin = 3
        Me.NodeTextBox7.ParentColumn = Me.TreeColumn7
        Me.NodeTextBox7.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'NodeTextBox16
        '
        Me.NodeTextBox16.DataPropertyName = "MinIlluminance"
        Me.NodeTextBox16.IncrementalSearchEnabled = True
        Me.NodeTextBox16.LeftMargin = 3
        Me.NodeTextBox16.ParentColumn = Nothing
        '
        'NodeTextBox8
        '
        Me.NodeTextBox8.DataPropertyName = "ParasiticPower"
        Me.NodeTextBox8.EditEnabled = False
        Me.NodeTextBox8.IncrementalSearchEnabled = True
        Me.NodeTextBox8.LeftMargin = 3
        Me.NodeTextBox8.ParentColumn = Me.TreeColumn8
        Me.NodeTextBox8.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'NodeTextBox9
        '
        Me.NodeTextBox9.DataPropertyName = "PhotocellOnTimerClock"
        Me.NodeTextBox9.EditEnabled = False
        Me.NodeTextBox9.IncrementalSearchEnabled = True
        Me.NodeTextBox9.LeftMargin = 3
        Me.NodeTextBox9.ParentColumn = Me.TreeColumn9
        Me.NodeTextBox9.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'NodeTextBox10
        '
        Me.NodeTextBox10.DataPropertyName = "AreaCutOff"
        Me.NodeTextBox10.EditEnabled = False
        Me.NodeTextBox10.IncrementalSearchEnabled = True
        Me.NodeTextBox10.LeftMargin = 3
        Me.NodeTextBox10.ParentColumn = Me.TreeColumn10
        Me.NodeTextBox10.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'NodeTextBox11
        '
        Me.NodeTextBox11.DataPropertyName = "DisplayLightingLampEfficacy"
        Me.NodeTextBox11.EditEnabled = False
        Me.NodeTextBox11.IncrementalSearchEnabled = True
        Me.NodeTextBox11.LeftMargin = 3
        Me.NodeTextBox11.ParentColumn = Me.TreeColumn11
        Me.NodeTextBox11.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'NodeTextBox12
        '
        Me.NodeTextBox12.DataPropertyName = "DisplayLightingATS"
        Me.NodeTextBox12.EditEnabled = False
        Me.NodeTextBox12.IncrementalSearchEnabled = True
        Me.NodeTextBox12.LeftMargin = 3
        Me.NodeTextBox12.ParentColumn = Me.TreeColumn12
        Me.NodeTextBox12.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'NodeTextBox15
        '
        Me.NodeTextBox15.DataPropertyName = "LightingEfficiencyPer100Lux"
        Me.NodeTextBox15.EditEnabled = False
        Me.NodeTextBox15.IncrementalSearchEnabled = True
        Me.NodeTextBox15.LeftMargin = 3
        Me.NodeTextBox15.ParentColumn = Me.tcLightingEfficiency
        Me.NodeTextBox15.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'btnUndo
        '
        Me.btnUndo.Enabled = False
        Me.btnUndo.Location = New System.Drawing.Point(647, 3)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(53, 23)
        Me.btnUndo.TabIndex = 3
        Me.btnUndo.Text = "Undo"
        Me.btnUndo.UseVisualStyleBackColor = True
        '
        'btnRedo
        '
        Me.btnRedo.Enabled = False
        Me.btnRedo.Location = New System.Drawing.Point(707, 3)
        Me.btnRedo.Name = "btnRedo"
        Me.btnRedo.Size = New System.Drawing.Size(53, 23)
        Me.btnRedo.TabIndex = 4
        Me.btnRedo.Text = "Redo"
        Me.btnRedo.UseVisualStyleBackColor = True
        '
        'WizardPageBase9
        '
        Me.WizardPageBase9.Controls.Add(Me.tlpHVACSetup)
        Me.WizardPageBase9.Description = "Manage HVAC Setup options and select a model to be active."
        Me.WizardPageBase9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase9.Index = 7
        Me.WizardPageBase9.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase9.Name = "WizardPageBase9"
        Me.WizardPageBase9.Size = New System.Drawing.Size(763, 569)
        Me.WizardPageBase9.TabIndex = 0
        Me.WizardPageBase9.Title = "Select Active HVAC Model"
        Me.WizardPageBase9.WizardPageParent = Me.WizardForm1
        '
        'tlpHVACSetup
        '
        Me.tlpHVACSetup.ColumnCount = 3
        Me.tlpHVACSetup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpHVACSetup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 600.0!))
        Me.tlpHVACSetup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpHVACSetup.Controls.Add(Me.flpActive, 1, 1)
        Me.tlpHVACSetup.Controls.Add(Me.TableLayoutPanel6, 1, 2)
        Me.tlpHVACSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpHVACSetup.Location = New System.Drawing.Point(0, 0)
        Me.tlpHVACSetup.Name = "tlpHVACSetup"
        Me.tlpHVACSetup.RowCount = 4
        Me.tlpHVACSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlpHVACSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpHVACSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.tlpHVACSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpHVACSetup.Size = New System.Drawing.Size(763, 569)
        Me.tlpHVACSetup.TabIndex = 0
        '
        'flpActive
        '
        Me.flpActive.Controls.Add(Me.lblActive)
        Me.flpActive.Controls.Add(Me.lblName)
        Me.flpActive.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpActive.Location = New System.Drawing.Point(84, 43)
        Me.flpActive.Name = "flpActive"
        Me.flpActive.Size = New System.Drawing.Size(594, 24)
        Me.flpActive.TabIndex = 1
        '
        'lblActive
        '
        Me.lblActive.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblActive.AutoSize = True
        Me.lblActive.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActive.Location = New System.Drawing.Point(3, 0)
        Me.lblActive.Name = "lblActive"
        Me.lblActive.Size = New System.Drawing.Size(91, 17)
        Me.lblActive.TabIndex = 0
        Me.lblActive.Text = "Active Setup:"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblName.Location = New System.Drawing.Point(100, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(126, 17)
        Me.lblName.TabIndex = 1
        Me.lblName.Text = "[Name Goes Here]"
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 2
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.tvwHVACSetups, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.flpButtons, 1, 0)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(84, 73)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(594, 294)
        Me.TableLayoutPanel6.TabIndex = 2
        '
        'tvwHVACSetups
        '
        Me.tvwHVACSetups.BackColor = System.Drawing.SystemColors.Window
        Me.tvwHVACSetups.Columns.Add(Me.tcHVACName)
        Me.tvwHVACSetups.Columns.Add(Me.tcHVACSys)
        Me.tvwHVACSetups.Columns.Add(Me.tcHVACDesc)
        Me.tvwHVACSetups.DefaultToolTipProvider = Nothing
        Me.tvwHVACSetups.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwHVACSetups.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwHVACSetups.FullRowSelect = True
        Me.tvwHVACSetups.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwHVACSetups.Location = New System.Drawing.Point(3, 3)
        Me.tvwHVACSetups.Model = Nothing
        Me.tvwHVACSetups.Name = "tvwHVACSetups"
        Me.tvwHVACSetups.NodeControls.Add(Me.nodActive)
        Me.tvwHVACSetups.NodeControls.Add(Me.nodHVACName)
        Me.tvwHVACSetups.NodeControls.Add(Me.nodHVACCount)
        Me.tvwHVACSetups.NodeControls.Add(Me.nodHVACDesc)
        Me.tvwHVACSetups.SelectedNode = Nothing
        Me.tvwHVACSetups.ShowLines = False
        Me.tvwHVACSetups.ShowPlusMinus = False
        Me.tvwHVACSetups.Size = New System.Drawing.Size(478, 288)
        Me.tvwHVACSetups.TabIndex = 0
        Me.tvwHVACSetups.Text = "tvwHVACSetups"
        Me.tvwHVACSetups.UseColumns = True
        '
        'tcHVACName
        '
        Me.tcHVACName.Header = "Setup"
        Me.tcHVACName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHVACName.TooltipText = Nothing
        Me.tcHVACName.Width = 120
        '
        'tcHVACSys
        '
        Me.tcHVACSys.Header = "No. Systems"
        Me.tcHVACSys.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHVACSys.TooltipText = Nothing
        Me.tcHVACSys.Width = 80
        '
        'tcHVACDesc
        '
        Me.tcHVACDesc.Header = "Description"
        Me.tcHVACDesc.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHVACDesc.TooltipText = Nothing
        Me.tcHVACDesc.Width = 200
        '
        'nodActive
        '
        Me.nodActive.DataPropertyName = "Image"
        Me.nodActive.LeftMargin = 1
        Me.nodActive.ParentColumn = Me.tcHVACName
        '
        'nodHVACName
        '
        Me.nodHVACName.DataPropertyName = "Name"
        Me.nodHVACName.EditOnClick = True
        Me.nodHVACName.IncrementalSearchEnabled = True
        Me.nodHVACName.LeftMargin = 3
        Me.nodHVACName.ParentColumn = Me.tcHVACName
        Me.nodHVACName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodHVACCount
        '
        Me.nodHVACCount.DataPropertyName = "Number"
        Me.nodHVACCount.EditEnabled = False
        Me.nodHVACCount.IncrementalSearchEnabled = True
        Me.nodHVACCount.LeftMargin = 3
        Me.nodHVACCount.ParentColumn = Me.tcHVACSys
        '
        'nodHVACDesc
        '
        Me.nodHVACDesc.DataPropertyName = "Description"
        Me.nodHVACDesc.EditOnClick = True
        Me.nodHVACDesc.IncrementalSearchEnabled = True
        Me.nodHVACDesc.LeftMargin = 3
        Me.nodHVACDesc.ParentColumn = Me.tcHVACDesc
        Me.nodHVACDesc.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'flpButtons
        '
        Me.flpButtons.Controls.Add(Me.btnHVACAdd)
        Me.flpButtons.Controls.Add(Me.btnHVACCopy)
        Me.flpButtons.Controls.Add(Me.btnHVACDel)
        Me.flpButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpButtons.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flpButtons.Location = New System.Drawing.Point(487, 3)
        Me.flpButtons.Name = "flpButtons"
        Me.flpButtons.Size = New System.Drawing.Size(104, 288)
        Me.flpButtons.TabIndex = 1
        '
        'btnHVACAdd
        '
        Me.btnHVACAdd.Image = CType(resources.GetObject("btnHVACAdd.Image"), System.Drawing.Image)
        Me.btnHVACAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHVACAdd.Location = New System.Drawing.Point(3, 3)
        Me.btnHVACAdd.Name = "btnHVACAdd"
        Me.btnHVACAdd.Size = New System.Drawing.Size(100, 30)
        Me.btnHVACAdd.TabIndex = 0
        Me.btnHVACAdd.Text = "Make Active"
        Me.btnHVACAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnHVACAdd.UseVisualStyleBackColor = True
        '
        'btnHVACCopy
        '
        Me.btnHVACCopy.Image = CType(resources.GetObject("btnHVACCopy.Image"), System.Drawing.Image)
        Me.btnHVACCopy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHVACCopy.Location = New System.Drawing.Point(3, 39)
        Me.btnHVACCopy.Name = "btnHVACCopy"
        Me.btnHVACCopy.Size = New System.Drawing.Size(100, 30)
        Me.btnHVACCopy.TabIndex = 1
        Me.btnHVACCopy.Text = "Copy"
        Me.btnHVACCopy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnHVACCopy.UseVisualStyleBackColor = True
        '
        'btnHVACDel
        '
        Me.btnHVACDel.Image = CType(resources.GetObject("btnHVACDel.Image"), System.Drawing.Image)
        Me.btnHVACDel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHVACDel.Location = New System.Drawing.Point(3, 75)
        Me.btnHVACDel.Name = "btnHVACDel"
        Me.btnHVACDel.Size = New System.Drawing.Size(100, 30)
        Me.btnHVACDel.TabIndex = 2
        Me.btnHVACDel.Text = "Delete"
        Me.btnHVACDel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnHVACDel.UseVisualStyleBackColor = True
        '
        'WizardPageBase10
        '
        Me.WizardPageBase10.Controls.Add(Me.tlpTabControlHider)
        Me.WizardPageBase10.Description = "Enter Project, Occupier and Certifier Details."
        Me.WizardPageBase10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase10.Index = 8
        Me.WizardPageBase10.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase10.Name = "WizardPageBase10"
        Me.WizardPageBase10.Size = New System.Drawing.Size(763, 569)
        Me.WizardPageBase10.TabIndex = 0
        Me.WizardPageBase10.Title = "BRUKL / EPC Information"
        Me.WizardPageBase10.WizardPageParent = Me.WizardForm1
        '
        'tlpTabControlHider
        '
        Me.tlpTabControlHider.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpTabControlHider.ColumnCount = 2
        Me.tlpTabControlHider.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpTabControlHider.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.tlpTabControlHider.Controls.Add(Me.tcHidden, 1, 0)
        Me.tlpTabControlHider.Controls.Add(Me.tcBRUCKL, 0, 0)
        Me.tlpTabControlHider.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpTabControlHider.Location = New System.Drawing.Point(0, 0)
        Me.tlpTabControlHider.Name = "tlpTabControlHider"
        Me.tlpTabControlHider.RowCount = 1
        Me.tlpTabControlHider.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpTabControlHider.Size = New System.Drawing.Size(763, 569)
        Me.tlpTabControlHider.TabIndex = 2
        '
        'tcHidden
        '
        Me.tcHidden.Location = New System.Drawing.Point(766, 3)
        Me.tcHidden.Name = "tcHidden"
        Me.tcHidden.SelectedIndex = 0
        Me.tcHidden.Size = New System.Drawing.Size(1, 100)
        Me.tcHidden.TabIndex = 1
        Me.tcHidden.Visible = False
        '
        'tcBRUCKL
        '
        Me.tcBRUCKL.Controls.Add(Me.TabGeneral)
        Me.tcBRUCKL.Controls.Add(Me.TabProjDetails)
        Me.tcBRUCKL.Controls.Add(Me.TabCertDetails)
        Me.tcBRUCKL.Controls.Add(Me.TabEmployerDetails)
        Me.tcBRUCKL.Controls.Add(Me.TabAirConditioningQuestionaire)
        Me.tcBRUCKL.Controls.Add(Me.TabRecommendations)
        Me.tcBRUCKL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcBRUCKL.Location = New System.Drawing.Point(0, 0)
        Me.tcBRUCKL.Margin = New System.Windows.Forms.Padding(0)
        Me.tcBRUCKL.Name = "tcBRUCKL"
        Me.tcBRUCKL.SelectedIndex = 0
        Me.tcBRUCKL.Size = New System.Drawing.Size(763, 569)
        Me.tcBRUCKL.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.tcBRUCKL.TabIndex = 0
        '
        'TabGeneral
        '
        Me.TabGeneral.Controls.Add(Me.dtpInspectionDate)
        Me.TabGeneral.Controls.Add(Me.cmbIndexType)
        Me.TabGeneral.Controls.Add(Me.cmbNOSLevel)
        Me.TabGeneral.Controls.Add(Me.cmbContextType)
        Me.TabGeneral.Controls.Add(Me.cmbBuildingEnvironment)
        Me.TabGeneral.Controls.Add(Me.cmbMainHeatingFuel)
        Me.TabGeneral.Controls.Add(Me.Label38)
        Me.TabGeneral.Controls.Add(Me.Label37)
        Me.TabGeneral.Controls.Add(Me.Label36)
        Me.TabGeneral.Controls.Add(Me.Label35)
        Me.TabGeneral.Controls.Add(Me.Label34)
        Me.TabGeneral.Controls.Add(Me.Label33)
        Me.TabGeneral.Controls.Add(Me.cmbLanguage)
        Me.TabGeneral.Controls.Add(Me.Label31)
        Me.TabGeneral.Controls.Add(Me.cmbTransactionType)
        Me.TabGeneral.Controls.Add(Me.Label32)
        Me.TabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.TabGeneral.Name = "TabGeneral"
        Me.TabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.TabGeneral.Size = New System.Drawing.Size(755, 543)
        Me.TabGeneral.TabIndex = 8
        Me.TabGeneral.Text = "General"
        Me.TabGeneral.UseVisualStyleBackColor = True
        '
        'dtpInspectionDate
        '
        Me.dtpInspectionDate.Location = New System.Drawing.Point(142, 212)
        Me.dtpInspectionDate.Name = "dtpInspectionDate"
        Me.dtpInspectionDate.Size = New System.Drawing.Size(289, 20)
        Me.dtpInspectionDate.TabIndex = 14
        '
        'cmbIndexType
        '
        Me.cmbIndexType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndexType.FormattingEnabled = True
        Me.cmbIndexType.Location = New System.Drawing.Point(142, 248)
        Me.cmbIndexType.Name = "cmbIndexType"
        Me.cmbIndexType.Size = New System.Drawing.Size(289, 21)
        Me.cmbIndexType.TabIndex = 16
        '
        'cmbNOSLevel
        '
        Me.cmbNOSLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNOSLevel.Enabled = False
        Me.cmbNOSLevel.FormattingEnabled = True
        Me.cmbNOSLevel.Location = New System.Drawing.Point(142, 324)
        Me.cmbNOSLevel.Name = "cmbNOSLevel"
        Me.cmbNOSLevel.Size = New System.Drawing.Size(289, 21)
        Me.cmbNOSLevel.TabIndex = 12
        Me.cmbNOSLevel.Visible = False
        '
        'cmbContextType
        '
        Me.cmbContextType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbContextType.FormattingEnabled = True
        Me.cmbContextType.Location = New System.Drawing.Point(142, 175)
        Me.cmbContextType.Name = "cmbContextType"
        Me.cmbContextType.Size = New System.Drawing.Size(289, 21)
        Me.cmbContextType.TabIndex = 10
        '
        'cmbBuildingEnvironment
        '
        Me.cmbBuildingEnvironment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuildingEnvironment.FormattingEnabled = True
        Me.cmbBuildingEnvironment.Location = New System.Drawing.Point(142, 137)
        Me.cmbBuildingEnvironment.Name = "cmbBuildingEnvironment"
        Me.cmbBuildingEnvironment.Size = New System.Drawing.Size(289, 21)
        Me.cmbBuildingEnvironment.TabIndex = 8
        '
        'cmbMainHeatingFuel
        '
        Me.cmbMainHeatingFuel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMainHeatingFuel.FormattingEnabled = True
        Me.cmbMainHeatingFuel.Location = New System.Drawing.Point(142, 99)
        Me.cmbMainHeatingFuel.Name = "cmbMainHeatingFuel"
        Me.cmbMainHeatingFuel.Size = New System.Drawing.Size(289, 21)
        Me.cmbMainHeatingFuel.TabIndex = 6
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(77, 250)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(60, 13)
        Me.Label38.TabIndex = 15
        Me.Label38.Text = "Index Type"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(55, 212)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(82, 13)
        Me.Label37.TabIndex = 13
        Me.Label37.Text = "Inspection Date"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(26, 326)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(111, 13)
        Me.Label36.TabIndex = 11
        Me.Label36.Text = "NOS Level of Building"
        Me.Label36.Visible = False
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(67, 177)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(70, 13)
        Me.Label35.TabIndex = 9
        Me.Label35.Text = "Context Type"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(31, 139)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(106, 13)
        Me.Label34.TabIndex = 7
        Me.Label34.Text = "Building Environment"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(17, 101)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(120, 13)
        Me.Label33.TabIndex = 5
        Me.Label33.Text = "Main Heating Fuel Type"
        '
        'cmbLanguage
        '
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.FormattingEnabled = True
        Me.cmbLanguage.Location = New System.Drawing.Point(143, 61)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.Size = New System.Drawing.Size(287, 21)
        Me.cmbLanguage.TabIndex = 4
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(82, 63)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(55, 13)
        Me.Label31.TabIndex = 3
        Me.Label31.Text = "Language"
        '
        'cmbTransactionType
        '
        Me.cmbTransactionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransactionType.FormattingEnabled = True
        Me.cmbTransactionType.Location = New System.Drawing.Point(144, 23)
        Me.cmbTransactionType.Name = "cmbTransactionType"
        Me.cmbTransactionType.Size = New System.Drawing.Size(285, 21)
        Me.cmbTransactionType.TabIndex = 2
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(47, 25)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(90, 13)
        Me.Label32.TabIndex = 1
        Me.Label32.Text = "Transaction Type"
        '
        'TabProjDetails
        '
        Me.TabProjDetails.Controls.Add(Me.chkAlt6)
        Me.TabProjDetails.Controls.Add(Me.chkAlt5)
        Me.TabProjDetails.Controls.Add(Me.chkAlt4)
        Me.TabProjDetails.Controls.Add(Me.chkAlt3)
        Me.TabProjDetails.Controls.Add(Me.chkAlt2)
        Me.TabProjDetails.Controls.Add(Me.chkAlt1)
        Me.TabProjDetails.Controls.Add(Me.txtAddress0)
        Me.TabProjDetails.Controls.Add(Me.txtAddress3)
        Me.TabProjDetails.Controls.Add(Me.txtAddress2)
        Me.TabProjDetails.Controls.Add(Me.txtPropertyRef)
        Me.TabProjDetails.Controls.Add(Me.lblPropertyRef)
        Me.TabProjDetails.Controls.Add(Me.Label13)
        Me.TabProjDetails.Controls.Add(Me.cmbProjBuildCat)
        Me.TabProjDetails.Controls.Add(Me.cmbProjBuildType)
        Me.TabProjDetails.Controls.Add(Me.Label19)
        Me.TabProjDetails.Controls.Add(Me.txtProjPostcode)
        Me.TabProjDetails.Controls.Add(Me.txtProjCity)
        Me.TabProjDetails.Controls.Add(Me.txtAddress1)
        Me.TabProjDetails.Controls.Add(Me.txtProjName)
        Me.TabProjDetails.Controls.Add(Me.Label18)
        Me.TabProjDetails.Controls.Add(Me.Label17)
        Me.TabProjDetails.Controls.Add(Me.Label14)
        Me.TabProjDetails.Controls.Add(Me.Label9)
        Me.TabProjDetails.Controls.Add(Me.Label1)
        Me.TabProjDetails.Controls.Add(Me.cmbProjBuildStage)
        Me.TabProjDetails.Location = New System.Drawing.Point(4, 22)
        Me.TabProjDetails.Name = "TabProjDetails"
        Me.TabProjDetails.Padding = New System.Windows.Forms.Padding(3)
        Me.TabProjDetails.Size = New System.Drawing.Size(755, 543)
        Me.TabProjDetails.TabIndex = 5
        Me.TabProjDetails.Text = "Project Details"
        Me.TabProjDetails.UseVisualStyleBackColor = True
        '
        'chkAlt6
        '
        Me.chkAlt6.AutoSize = True
        Me.chkAlt6.Location = New System.Drawing.Point(127, 494)
        Me.chkAlt6.Name = "chkAlt6"
        Me.chkAlt6.Size = New System.Drawing.Size(281, 17)
        Me.chkAlt6.TabIndex = 28
        Me.chkAlt6.Text = "Are heat pumps used in the proposed design solution?"
        Me.chkAlt6.UseVisualStyleBackColor = True
        '
        'chkAlt5
        '
        Me.chkAlt5.AutoSize = True
        Me.chkAlt5.Location = New System.Drawing.Point(127, 471)
        Me.chkAlt5.Name = "chkAlt5"
        Me.chkAlt5.Size = New System.Drawing.Size(325, 17)
        Me.chkAlt5.TabIndex = 27
        Me.chkAlt5.Text = "Is district heating/cooling used in the proposed design solution?"
        Me.chkAlt5.UseVisualStyleBackColor = True
        '
        'chkAlt4
        '
        Me.chkAlt4.AutoSize = True
        Me.chkAlt4.Location = New System.Drawing.Point(127, 448)
        Me.chkAlt4.Name = "chkAlt4"
        Me.chkAlt4.Size = New System.Drawing.Size(240, 17)
        Me.chkAlt4.TabIndex = 26
        Me.chkAlt4.Text = "Is CHP used in the proposed design solution?"
        Me.chkAlt4.UseVisualStyleBackColor = True
        '
        'chkAlt3
        '
        Me.chkAlt3.AutoSize = True
        Me.chkAlt3.Location = New System.Drawing.Point(127, 425)
        Me.chkAlt3.Name = "chkAlt3"
        Me.chkAlt3.Size = New System.Drawing.Size(350, 17)
        Me.chkAlt3.TabIndex = 25
        Me.chkAlt3.Text = "Are renewable energy systems used in the proposed design solution?"
        Me.chkAlt3.UseVisualStyleBackColor = True
        '
        'chkAlt2
        '
        Me.chkAlt2.AutoSize = True
        Me.chkAlt2.Location = New System.Drawing.Point(127, 402)
        Me.chkAlt2.Name = "chkAlt2"
        Me.chkAlt2.Size = New System.Drawing.Size(348, 17)
        Me.chkAlt2.TabIndex = 24
        Me.chkAlt2.Text = "Is evidence of such a feasibility assessment available for inspection?"
        Me.chkAlt2.UseVisualStyleBackColor = True
        '
        'chkAlt1
        '
        Me.chkAlt1.AutoSize = True
        Me.chkAlt1.Location = New System.Drawing.Point(127, 366)
        Me.chkAlt1.Name = "chkAlt1"
        Me.chkAlt1.Size = New System.Drawing.Size(521, 30)
        Me.chkAlt1.TabIndex = 23
        Me.chkAlt1.Text = resources.GetString("chkAlt1.Text")
        Me.chkAlt1.UseVisualStyleBackColor = True
        '
        'txtAddress0
        '
        Me.txtAddress0.Location = New System.Drawing.Point(127, 85)
        Me.txtAddress0.Name = "txtAddress0"
        Me.txtAddress0.Size = New System.Drawing.Size(326, 20)
        Me.txtAddress0.TabIndex = 6
        '
        'txtAddress3
        '
        Me.txtAddress3.Location = New System.Drawing.Point(127, 174)
        Me.txtAddress3.Name = "txtAddress3"
        Me.txtAddress3.Size = New System.Drawing.Size(326, 20)
        Me.txtAddress3.TabIndex = 9
        '
        'txtAddress2
        '
        Me.txtAddress2.Location = New System.Drawing.Point(127, 144)
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.Size = New System.Drawing.Size(326, 20)
        Me.txtAddress2.TabIndex = 8
        '
        'txtPropertyRef
        '
        Me.txtPropertyRef.Location = New System.Drawing.Point(127, 54)
        Me.txtPropertyRef.MaxLength = 12
        Me.txtPropertyRef.Name = "txtPropertyRef"
        Me.txtPropertyRef.Size = New System.Drawing.Size(326, 20)
        Me.txtPropertyRef.TabIndex = 4
        '
        'lblPropertyRef
        '
        Me.lblPropertyRef.AutoSize = True
        Me.lblPropertyRef.Location = New System.Drawing.Point(23, 54)
        Me.lblPropertyRef.Name = "lblPropertyRef"
        Me.lblPropertyRef.Size = New System.Drawing.Size(99, 13)
        Me.lblPropertyRef.TabIndex = 3
        Me.lblPropertyRef.Text = "Property Reference"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(32, 327)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(89, 13)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "Building Category"
        '
        'cmbProjBuildCat
        '
        Me.cmbProjBuildCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProjBuildCat.FormattingEnabled = True
        Me.cmbProjBuildCat.Location = New System.Drawing.Point(127, 327)
        Me.cmbProjBuildCat.Name = "cmbProjBuildCat"
        Me.cmbProjBuildCat.Size = New System.Drawing.Size(326, 21)
        Me.cmbProjBuildCat.TabIndex = 18
        '
        'cmbProjBuildType
        '
        Me.cmbProjBuildType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProjBuildType.FormattingEnabled = True
        Me.cmbProjBuildType.Location = New System.Drawing.Point(127, 265)
        Me.cmbProjBuildType.Name = "cmbProjBuildType"
        Me.cmbProjBuildType.Size = New System.Drawing.Size(326, 21)
        Me.cmbProjBuildType.TabIndex = 14
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(50, 265)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(71, 13)
        Me.Label19.TabIndex = 13
        Me.Label19.Text = "Building Type"
        '
        'txtProjPostcode
        '
        Me.txtProjPostcode.Location = New System.Drawing.Point(127, 235)
        Me.txtProjPostcode.Name = "txtProjPostcode"
        Me.txtProjPostcode.Size = New System.Drawing.Size(149, 20)
        Me.txtProjPostcode.TabIndex = 12
        '
        'txtProjCity
        '
        Me.txtProjCity.Location = New System.Drawing.Point(127, 205)
        Me.txtProjCity.Name = "txtProjCity"
        Me.txtProjCity.Size = New System.Drawing.Size(149, 20)
        Me.txtProjCity.TabIndex = 10
        '
        'txtAddress1
        '
        Me.txtAddress1.Location = New System.Drawing.Point(127, 114)
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.Size = New System.Drawing.Size(326, 20)
        Me.txtAddress1.TabIndex = 7
        '
        'txtProjName
        '
        Me.txtProjName.Location = New System.Drawing.Point(127, 24)
        Me.txtProjName.Name = "txtProjName"
        Me.txtProjName.Size = New System.Drawing.Size(326, 20)
        Me.txtProjName.TabIndex = 2
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(68, 235)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(52, 13)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "Postcode"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(96, 205)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(24, 13)
        Me.Label17.TabIndex = 9
        Me.Label17.Text = "City"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(36, 86)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(85, 13)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "Building Address"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(50, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(71, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Project Name"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(46, 296)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Building Stage"
        '
        'cmbProjBuildStage
        '
        Me.cmbProjBuildStage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProjBuildStage.FormattingEnabled = True
        Me.cmbProjBuildStage.Location = New System.Drawing.Point(127, 296)
        Me.cmbProjBuildStage.Name = "cmbProjBuildStage"
        Me.cmbProjBuildStage.Size = New System.Drawing.Size(149, 21)
        Me.cmbProjBuildStage.TabIndex = 16
        '
        'TabCertDetails
        '
        Me.TabCertDetails.Controls.Add(Me.btnSaveCertifierDetails)
        Me.TabCertDetails.Controls.Add(Me.btnLoadCertifierDetails)
        Me.TabCertDetails.Controls.Add(Me.Label43)
        Me.TabCertDetails.Controls.Add(Me.Label42)
        Me.TabCertDetails.Controls.Add(Me.Label41)
        Me.TabCertDetails.Controls.Add(Me.cmbQualifications)
        Me.TabCertDetails.Controls.Add(Me.txtAssesorNumber)
        Me.TabCertDetails.Controls.Add(Me.txtAccreditationScheme)
        Me.TabCertDetails.Controls.Add(Me.txtEPCgenCode)
        Me.TabCertDetails.Controls.Add(Me.lblEPCGenCode)
        Me.TabCertDetails.Controls.Add(Me.chkEPCgenkey)
        Me.TabCertDetails.Controls.Add(Me.txtCertPostcode)
        Me.TabCertDetails.Controls.Add(Me.txtCertCity)
        Me.TabCertDetails.Controls.Add(Me.txtCertAddress)
        Me.TabCertDetails.Controls.Add(Me.txtCertTelephone)
        Me.TabCertDetails.Controls.Add(Me.txtCertName)
        Me.TabCertDetails.Controls.Add(Me.Label25)
        Me.TabCertDetails.Controls.Add(Me.Label26)
        Me.TabCertDetails.Controls.Add(Me.Label27)
        Me.TabCertDetails.Controls.Add(Me.Label28)
        Me.TabCertDetails.Controls.Add(Me.Label29)
        Me.TabCertDetails.Location = New System.Drawing.Point(4, 22)
        Me.TabCertDetails.Name = "TabCertDetails"
        Me.TabCertDetails.Padding = New System.Windows.Forms.Padding(3)
        Me.TabCertDetails.Size = New System.Drawing.Size(755, 543)
        Me.TabCertDetails.TabIndex = 7
        Me.TabCertDetails.Text = "Certifier Details"
        Me.TabCertDetails.UseVisualStyleBackColor = True
        '
        'btnSaveCertifierDetails
        '
        Me.btnSaveCertifierDetails.Location = New System.Drawing.Point(505, 44)
        Me.btnSaveCertifierDetails.Name = "btnSaveCertifierDetails"
        Me.btnSaveCertifierDetails.Size = New System.Drawing.Size(116, 23)
        Me.btnSaveCertifierDetails.TabIndex = 21
        Me.btnSaveCertifierDetails.Text = "Store in registry"
        Me.btnSaveCertifierDetails.UseVisualStyleBackColor = True
        '
        'btnLoadCertifierDetails
        '
        Me.btnLoadCertifierDetails.Location = New System.Drawing.Point(505, 9)
        Me.btnLoadCertifierDetails.Name = "btnLoadCertifierDetails"
        Me.btnLoadCertifierDetails.Size = New System.Drawing.Size(116, 23)
        Me.btnLoadCertifierDetails.TabIndex = 20
        Me.btnLoadCertifierDetails.Text = "Load from registry"
        Me.btnLoadCertifierDetails.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(103, 342)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(70, 13)
        Me.Label43.TabIndex = 15
        Me.Label43.Text = "Qualifications"
        Me.Label43.Visible = False
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(89, 242)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(89, 13)
        Me.Label42.TabIndex = 13
        Me.Label42.Text = "Assessor Number"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(62, 206)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(111, 13)
        Me.Label41.TabIndex = 11
        Me.Label41.Text = "Accreditation Scheme"
        '
        'cmbQualifications
        '
        Me.cmbQualifications.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbQualifications.Enabled = False
        Me.cmbQualifications.FormattingEnabled = True
        Me.cmbQualifications.Location = New System.Drawing.Point(178, 339)
        Me.cmbQualifications.Name = "cmbQualifications"
        Me.cmbQualifications.Size = New System.Drawing.Size(239, 21)
        Me.cmbQualifications.TabIndex = 16
        Me.cmbQualifications.Visible = False
        '
        'txtAssesorNumber
        '
        Me.txtAssesorNumber.Location = New System.Drawing.Point(178, 239)
        Me.txtAssesorNumber.MaxLength = 10
        Me.txtAssesorNumber.Name = "txtAssesorNumber"
        Me.txtAssesorNumber.Size = New System.Drawing.Size(239, 20)
        Me.txtAssesorNumber.TabIndex = 14
        '
        'txtAccreditationScheme
        '
        Me.txtAccreditationScheme.Location = New System.Drawing.Point(178, 203)
        Me.txtAccreditationScheme.Name = "txtAccreditationScheme"
        Me.txtAccreditationScheme.Size = New System.Drawing.Size(239, 20)
        Me.txtAccreditationScheme.TabIndex = 12
        '
        'txtEPCgenCode
        '
        Me.txtEPCgenCode.Enabled = False
        Me.txtEPCgenCode.Location = New System.Drawing.Point(178, 296)
        Me.txtEPCgenCode.MaxLength = 8
        Me.txtEPCgenCode.Name = "txtEPCgenCode"
        Me.txtEPCgenCode.Size = New System.Drawing.Size(175, 20)
        Me.txtEPCgenCode.TabIndex = 19
        Me.txtEPCgenCode.Visible = False
        '
        'lblEPCGenCode
        '
        Me.lblEPCGenCode.AutoSize = True
        Me.lblEPCGenCode.Location = New System.Drawing.Point(17, 299)
        Me.lblEPCGenCode.Name = "lblEPCGenCode"
        Me.lblEPCGenCode.Size = New System.Drawing.Size(156, 13)
        Me.lblEPCGenCode.TabIndex = 18
        Me.lblEPCGenCode.Text = "EPCgen.net Authorisation Code"
        Me.lblEPCGenCode.Visible = False
        '
        'chkEPCgenkey
        '
        Me.chkEPCgenkey.AutoSize = True
        Me.chkEPCgenkey.Location = New System.Drawing.Point(178, 271)
        Me.chkEPCgenkey.Name = "chkEPCgenkey"
        Me.chkEPCgenkey.Size = New System.Drawing.Size(273, 17)
        Me.chkEPCgenkey.TabIndex = 17
        Me.chkEPCgenkey.Text = "I have been given a EPCgen.net Authorisation Code"
        Me.chkEPCgenkey.UseVisualStyleBackColor = True
        '
        'txtCertPostcode
        '
        Me.txtCertPostcode.Location = New System.Drawing.Point(178, 167)
        Me.txtCertPostcode.Name = "txtCertPostcode"
        Me.txtCertPostcode.Size = New System.Drawing.Size(175, 20)
        Me.txtCertPostcode.TabIndex = 10
        '
        'txtCertCity
        '
        Me.txtCertCity.Location = New System.Drawing.Point(178, 131)
        Me.txtCertCity.Name = "txtCertCity"
        Me.txtCertCity.Size = New System.Drawing.Size(175, 20)
        Me.txtCertCity.TabIndex = 8
        '
        'txtCertAddress
        '
        Me.txtCertAddress.Location = New System.Drawing.Point(178, 95)
        Me.txtCertAddress.Name = "txtCertAddress"
        Me.txtCertAddress.Size = New System.Drawing.Size(175, 20)
        Me.txtCertAddress.TabIndex = 6
        '
        'txtCertTelephone
        '
        Me.txtCertTelephone.Location = New System.Drawing.Point(178, 59)
        Me.txtCertTelephone.Name = "txtCertTelephone"
        Me.txtCertTelephone.Size = New System.Drawing.Size(175, 20)
        Me.txtCertTelephone.TabIndex = 4
        '
        'txtCertName
        '
        Me.txtCertName.Location = New System.Drawing.Point(178, 23)
        Me.txtCertName.Name = "txtCertName"
        Me.txtCertName.Size = New System.Drawing.Size(175, 20)
        Me.txtCertName.TabIndex = 2
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(121, 170)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(52, 13)
        Me.Label25.TabIndex = 9
        Me.Label25.Text = "Postcode"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(149, 134)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(24, 13)
        Me.Label26.TabIndex = 7
        Me.Label26.Text = "City"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(128, 98)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(45, 13)
        Me.Label27.TabIndex = 5
        Me.Label27.Text = "Address"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(95, 62)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(78, 13)
        Me.Label28.TabIndex = 3
        Me.Label28.Text = "Telephone No."
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(138, 26)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(35, 13)
        Me.Label29.TabIndex = 1
        Me.Label29.Text = "Name"
        '
        'TabEmployerDetails
        '
        Me.TabEmployerDetails.Controls.Add(Me.btnSaveEmployerDetails)
        Me.TabEmployerDetails.Controls.Add(Me.btnLoadEmployerDetails)
        Me.TabEmployerDetails.Controls.Add(Me.cmbRelatedPartyDisclosure)
        Me.TabEmployerDetails.Controls.Add(Me.dtpInsuranceExpiryDate)
        Me.TabEmployerDetails.Controls.Add(Me.dtpInsuranceStartDate)
        Me.TabEmployerDetails.Controls.Add(Me.txtInsurancePILimit)
        Me.TabEmployerDetails.Controls.Add(Me.txtInsurancePolicyNumber)
        Me.TabEmployerDetails.Controls.Add(Me.txtInsurer)
        Me.TabEmployerDetails.Controls.Add(Me.txtEmployerAddress)
        Me.TabEmployerDetails.Controls.Add(Me.txtEmployerName)
        Me.TabEmployerDetails.Controls.Add(Me.Label51)
        Me.TabEmployerDetails.Controls.Add(Me.Label50)
        Me.TabEmployerDetails.Controls.Add(Me.Label49)
        Me.TabEmployerDetails.Controls.Add(Me.Label48)
        Me.TabEmployerDetails.Controls.Add(Me.Label47)
        Me.TabEmployerDetails.Controls.Add(Me.Label46)
        Me.TabEmployerDetails.Controls.Add(Me.Label45)
        Me.TabEmployerDetails.Controls.Add(Me.Label44)
        Me.TabEmployerDetails.Location = New System.Drawing.Point(4, 22)
        Me.TabEmployerDetails.Name = "TabEmployerDetails"
        Me.TabEmployerDetails.Padding = New System.Windows.Forms.Padding(3)
        Me.TabEmployerDetails.Size = New System.Drawing.Size(755, 543)
        Me.TabEmployerDetails.TabIndex = 9
        Me.TabEmployerDetails.Text = "Employer Details"
        Me.TabEmployerDetails.UseVisualStyleBackColor = True
        '
        'btnSaveEmployerDetails
        '
        Me.btnSaveEmployerDetails.Location = New System.Drawing.Point(588, 51)
        Me.btnSaveEmployerDetails.Name = "btnSaveEmployerDetails"
        Me.btnSaveEmployerDetails.Size = New System.Drawing.Size(116, 23)
        Me.btnSaveEmployerDetails.TabIndex = 18
        Me.btnSaveEmployerDetails.Text = "Store in registry"
        Me.btnSaveEmployerDetails.UseVisualStyleBackColor = True
        '
        'btnLoadEmployerDetails
        '
        Me.btnLoadEmployerDetails.Location = New System.Drawing.Point(588, 16)
        Me.btnLoadEmployerDetails.Name = "btnLoadEmployerDetails"
        Me.btnLoadEmployerDetails.Size = New System.Drawing.Size(116, 23)
        Me.btnLoadEmployerDetails.TabIndex = 17
        Me.btnLoadEmployerDetails.Text = "Load from registry"
        Me.btnLoadEmployerDetails.UseVisualStyleBackColor = True
        '
        'cmbRelatedPartyDisclosure
        '
        Me.cmbRelatedPartyDisclosure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRelatedPartyDisclosure.FormattingEnabled = True
        Me.cmbRelatedPartyDisclosure.Location = New System.Drawing.Point(205, 106)
        Me.cmbRelatedPartyDisclosure.Name = "cmbRelatedPartyDisclosure"
        Me.cmbRelatedPartyDisclosure.Size = New System.Drawing.Size(402, 21)
        Me.cmbRelatedPartyDisclosure.TabIndex = 6
        '
        'dtpInsuranceExpiryDate
        '
        Me.dtpInsuranceExpiryDate.Location = New System.Drawing.Point(205, 286)
        Me.dtpInsuranceExpiryDate.Name = "dtpInsuranceExpiryDate"
        Me.dtpInsuranceExpiryDate.Size = New System.Drawing.Size(290, 20)
        Me.dtpInsuranceExpiryDate.TabIndex = 16
        '
        'dtpInsuranceStartDate
        '
        Me.dtpInsuranceStartDate.Location = New System.Drawing.Point(206, 250)
        Me.dtpInsuranceStartDate.Name = "dtpInsuranceStartDate"
        Me.dtpInsuranceStartDate.Size = New System.Drawing.Size(289, 20)
        Me.dtpInsuranceStartDate.TabIndex = 14
        '
        'txtInsurancePILimit
        '
        Me.txtInsurancePILimit.Location = New System.Drawing.Point(205, 214)
        Me.txtInsurancePILimit.Name = "txtInsurancePILimit"
        Me.txtInsurancePILimit.Size = New System.Drawing.Size(289, 20)
        Me.txtInsurancePILimit.TabIndex = 12
        '
        'txtInsurancePolicyNumber
        '
        Me.txtInsurancePolicyNumber.Location = New System.Drawing.Point(206, 178)
        Me.txtInsurancePolicyNumber.Name = "txtInsurancePolicyNumber"
        Me.txtInsurancePolicyNumber.Size = New System.Drawing.Size(289, 20)
        Me.txtInsurancePolicyNumber.TabIndex = 10
        '
        'txtInsurer
        '
        Me.txtInsurer.Location = New System.Drawing.Point(205, 142)
        Me.txtInsurer.Name = "txtInsurer"
        Me.txtInsurer.Size = New System.Drawing.Size(289, 20)
        Me.txtInsurer.TabIndex = 8
        '
        'txtEmployerAddress
        '
        Me.txtEmployerAddress.Location = New System.Drawing.Point(205, 70)
        Me.txtEmployerAddress.Name = "txtEmployerAddress"
        Me.txtEmployerAddress.Size = New System.Drawing.Size(289, 20)
        Me.txtEmployerAddress.TabIndex = 4
        '
        'txtEmployerName
        '
        Me.txtEmployerName.Location = New System.Drawing.Point(206, 34)
        Me.txtEmployerName.Name = "txtEmployerName"
        Me.txtEmployerName.Size = New System.Drawing.Size(289, 20)
        Me.txtEmployerName.TabIndex = 2
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(85, 290)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(111, 13)
        Me.Label51.TabIndex = 15
        Me.Label51.Text = "Insurance Expiry Date"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(91, 253)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(105, 13)
        Me.Label50.TabIndex = 13
        Me.Label50.Text = "Insurance Start Date"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(90, 217)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(106, 13)
        Me.Label49.TabIndex = 11
        Me.Label49.Text = "Insurance PI Limit (£)"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(71, 181)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(125, 13)
        Me.Label48.TabIndex = 9
        Me.Label48.Text = "Insurance Policy Number"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(157, 145)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(39, 13)
        Me.Label47.TabIndex = 7
        Me.Label47.Text = "Insurer"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(73, 109)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(123, 13)
        Me.Label46.TabIndex = 5
        Me.Label46.Text = "Related Party Disclosure"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(64, 73)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(132, 13)
        Me.Label45.TabIndex = 3
        Me.Label45.Text = "Employer/Trading Address"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(74, 37)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(122, 13)
        Me.Label44.TabIndex = 1
        Me.Label44.Text = "Employer/Trading Name"
        '
        'TabAirConditioningQuestionaire
        '
        Me.TabAirConditioningQuestionaire.Controls.Add(Me.txtExactTotalRatedOutput)
        Me.TabAirConditioningQuestionaire.Controls.Add(Me.cmbAirConInspection)
        Me.TabAirConditioningQuestionaire.Controls.Add(Me.cmbRatedOutput)
        Me.TabAirConditioningQuestionaire.Controls.Add(Me.cmbAirCon)
        Me.TabAirConditioningQuestionaire.Controls.Add(Me.Label59)
        Me.TabAirConditioningQuestionaire.Controls.Add(Me.Label58)
        Me.TabAirConditioningQuestionaire.Controls.Add(Me.Label57)
        Me.TabAirConditioningQuestionaire.Controls.Add(Me.Label56)
        Me.TabAirConditioningQuestionaire.Location = New System.Drawing.Point(4, 22)
        Me.TabAirConditioningQuestionaire.Name = "TabAirConditioningQuestionaire"
        Me.TabAirConditioningQuestionaire.Padding = New System.Windows.Forms.Padding(3)
        Me.TabAirConditioningQuestionaire.Size = New System.Drawing.Size(755, 543)
        Me.TabAirConditioningQuestionaire.TabIndex = 11
        Me.TabAirConditioningQuestionaire.Text = "Air Conditioning Questionnaire"
        Me.TabAirConditioningQuestionaire.UseVisualStyleBackColor = True
        '
        'txtExactTotalRatedOutput
        '
        Me.txtExactTotalRatedOutput.Enabled = False
        Me.txtExactTotalRatedOutput.Location = New System.Drawing.Point(395, 154)
        Me.txtExactTotalRatedOutput.Name = "txtExactTotalRatedOutput"
        Me.txtExactTotalRatedOutput.Size = New System.Drawing.Size(190, 20)
        Me.txtExactTotalRatedOutput.TabIndex = 6
        '
        'cmbAirConInspection
        '
        Me.cmbAirConInspection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAirConInspection.Enabled = False
        Me.cmbAirConInspection.FormattingEnabled = True
        Me.cmbAirConInspection.Location = New System.Drawing.Point(395, 218)
        Me.cmbAirConInspection.Name = "cmbAirConInspection"
        Me.cmbAirConInspection.Size = New System.Drawing.Size(190, 21)
        Me.cmbAirConInspection.TabIndex = 7
        '
        'cmbRatedOutput
        '
        Me.cmbRatedOutput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRatedOutput.Enabled = False
        Me.cmbRatedOutput.FormattingEnabled = True
        Me.cmbRatedOutput.Location = New System.Drawing.Point(395, 89)
        Me.cmbRatedOutput.Name = "cmbRatedOutput"
        Me.cmbRatedOutput.Size = New System.Drawing.Size(190, 21)
        Me.cmbRatedOutput.TabIndex = 5
        '
        'cmbAirCon
        '
        Me.cmbAirCon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAirCon.FormattingEnabled = True
        Me.cmbAirCon.Location = New System.Drawing.Point(395, 24)
        Me.cmbAirCon.Name = "cmbAirCon"
        Me.cmbAirCon.Size = New System.Drawing.Size(190, 21)
        Me.cmbAirCon.TabIndex = 4
        '
        'Label59
        '
        Me.Label59.Location = New System.Drawing.Point(21, 215)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(363, 26)
        Me.Label59.TabIndex = 3
        Me.Label59.Text = "Has an air conditioning inspection been commissioned for compliance with Energy P" &
    "erformance of Buildings regulations?"
        '
        'Label58
        '
        Me.Label58.Location = New System.Drawing.Point(21, 153)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(363, 26)
        Me.Label58.TabIndex = 2
        Me.Label58.Text = "What is the exact total effective rated output of the air conditioning in the bui" &
    "lding in kW?"
        '
        'Label57
        '
        Me.Label57.Location = New System.Drawing.Point(21, 74)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(363, 52)
        Me.Label57.TabIndex = 1
        Me.Label57.Text = resources.GetString("Label57.Text")
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(138, 24)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(246, 13)
        Me.Label56.TabIndex = 0
        Me.Label56.Text = "Does the building have an air conditioning system?"
        '
        'TabRecommendations
        '
        Me.TabRecommendations.Controls.Add(Me.tlpRecommendations)
        Me.TabRecommendations.Location = New System.Drawing.Point(4, 22)
        Me.TabRecommendations.Name = "TabRecommendations"
        Me.TabRecommendations.Padding = New System.Windows.Forms.Padding(3)
        Me.TabRecommendations.Size = New System.Drawing.Size(755, 543)
        Me.TabRecommendations.TabIndex = 12
        Me.TabRecommendations.Text = "EPC Recommendations"
        Me.TabRecommendations.UseVisualStyleBackColor = True
        '
        'tlpRecommendations
        '
        Me.tlpRecommendations.ColumnCount = 4
        Me.tlpRecommendations.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpRecommendations.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpRecommendations.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpRecommendations.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpRecommendations.Controls.Add(Me.lvwRecommendations, 0, 1)
        Me.tlpRecommendations.Controls.Add(Me.btnAddRec, 1, 0)
        Me.tlpRecommendations.Controls.Add(Me.btnEditRec, 2, 0)
        Me.tlpRecommendations.Controls.Add(Me.btnRemoveRec, 3, 0)
        Me.tlpRecommendations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpRecommendations.Location = New System.Drawing.Point(3, 3)
        Me.tlpRecommendations.Name = "tlpRecommendations"
        Me.tlpRecommendations.RowCount = 2
        Me.tlpRecommendations.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpRecommendations.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpRecommendations.Size = New System.Drawing.Size(749, 537)
        Me.tlpRecommendations.TabIndex = 1
        '
        'lvwRecommendations
        '
        Me.lvwRecommendations.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chRecCode, Me.chRecText, Me.chRecEnergyImpact, Me.chRecCO2Impact, Me.chRecPayback, Me.chRecComment})
        Me.tlpRecommendations.SetColumnSpan(Me.lvwRecommendations, 4)
        Me.lvwRecommendations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwRecommendations.FullRowSelect = True
        Me.lvwRecommendations.HideSelection = False
        Me.lvwRecommendations.Location = New System.Drawing.Point(3, 32)
        Me.lvwRecommendations.MultiSelect = False
        Me.lvwRecommendations.Name = "lvwRecommendations"
        Me.lvwRecommendations.Size = New System.Drawing.Size(743, 502)
        Me.lvwRecommendations.SmallImageList = Me.imgList
        Me.lvwRecommendations.TabIndex = 0
        Me.lvwRecommendations.UseCompatibleStateImageBehavior = False
        Me.lvwRecommendations.View = System.Windows.Forms.View.Details
        '
        'chRecCode
        '
        Me.chRecCode.Text = "Code"
        Me.chRecCode.Width = 79
        '
        'chRecText
        '
        Me.chRecText.Text = "Text"
        Me.chRecText.Width = 328
        '
        'chRecEnergyImpact
        '
        Me.chRecEnergyImpact.Text = "Energy Impact"
        Me.chRecEnergyImpact.Width = 84
        '
        'chRecCO2Impact
        '
        Me.chRecCO2Impact.Text = "CO2 Impact"
        Me.chRecCO2Impact.Width = 71
        '
        'chRecPayback
        '
        Me.chRecPayback.Text = "Payback"
        '
        'chRecComment
        '
        Me.chRecComment.Text = "Comment"
        Me.chRecComment.Width = 237
        '
        'btnAddRec
        '
        Me.btnAddRec.Location = New System.Drawing.Point(509, 3)
        Me.btnAddRec.Name = "btnAddRec"
        Me.btnAddRec.Size = New System.Drawing.Size(75, 23)
        Me.btnAddRec.TabIndex = 1
        Me.btnAddRec.Text = "Add"
        Me.btnAddRec.UseVisualStyleBackColor = True
        '
        'btnEditRec
        '
        Me.btnEditRec.Location = New System.Drawing.Point(590, 3)
        Me.btnEditRec.Name = "btnEditRec"
        Me.btnEditRec.Size = New System.Drawing.Size(75, 23)
        Me.btnEditRec.TabIndex = 1
        Me.btnEditRec.Text = "Edit"
        Me.btnEditRec.UseVisualStyleBackColor = True
        '
        'btnRemoveRec
        '
        Me.btnRemoveRec.Location = New System.Drawing.Point(671, 3)
        Me.btnRemoveRec.Name = "btnRemoveRec"
        Me.btnRemoveRec.Size = New System.Drawing.Size(75, 23)
        Me.btnRemoveRec.TabIndex = 1
        Me.btnRemoveRec.Text = "Remove"
        Me.btnRemoveRec.UseVisualStyleBackColor = True
        '
        'WizardPageBase8
        '
        Me.WizardPageBase8.Controls.Add(Me.PnlGeneration1)
        Me.WizardPageBase8.Description = "Select the buildings to be generated and tasks to be performed, then click 'Go'."
        Me.WizardPageBase8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase8.Index = 9
        Me.WizardPageBase8.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase8.Name = "WizardPageBase8"
        Me.WizardPageBase8.Size = New System.Drawing.Size(763, 569)
        Me.WizardPageBase8.TabIndex = 0
        Me.WizardPageBase8.Title = "Generation and Simulation"
        Me.WizardPageBase8.WizardPageParent = Me.WizardForm1
        '
        'PnlGeneration1
        '
        Me.PnlGeneration1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlGeneration1.Location = New System.Drawing.Point(0, 0)
        Me.PnlGeneration1.Name = "PnlGeneration1"
        Me.PnlGeneration1.Size = New System.Drawing.Size(763, 569)
        Me.PnlGeneration1.TabIndex = 0
        '
        'tcHeatingCircuit
        '
        Me.tcHeatingCircuit.Header = "Heating Circuit"
        Me.tcHeatingCircuit.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHeatingCircuit.TooltipText = Nothing
        Me.tcHeatingCircuit.Width = 150
        '
        'tcHeatingSystemType
        '
        Me.tcHeatingSystemType.Header = "Heating System Type"
        Me.tcHeatingSystemType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHeatingSystemType.TooltipText = Nothing
        Me.tcHeatingSystemType.Width = 200
        '
        'tcHeatSource
        '
        Me.tcHeatSource.Header = "Heat Source"
        Me.tcHeatSource.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHeatSource.TooltipText = Nothing
        Me.tcHeatSource.Width = 200
        '
        'tcHVACSystemType
        '
        Me.tcHVACSystemType.Header = "HVAC System Type"
        Me.tcHVACSystemType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcHVACSystemType.TooltipText = Nothing
        Me.tcHVACSystemType.Width = 200
        '
        'ncHeatingCircuit
        '
        Me.ncHeatingCircuit.DataPropertyName = "Name"
        Me.ncHeatingCircuit.IncrementalSearchEnabled = True
        Me.ncHeatingCircuit.LeftMargin = 3
        Me.ncHeatingCircuit.ParentColumn = Nothing
        '
        'nccmbHeatingSystemType
        '
        Me.nccmbHeatingSystemType.IncrementalSearchEnabled = True
        Me.nccmbHeatingSystemType.LeftMargin = 3
        Me.nccmbHeatingSystemType.ParentColumn = Nothing
        '
        'nccmbHeatSource
        '
        Me.nccmbHeatSource.IncrementalSearchEnabled = True
        Me.nccmbHeatSource.LeftMargin = 3
        Me.nccmbHeatSource.ParentColumn = Nothing
        '
        'nccmbHVACSystemType
        '
        Me.nccmbHVACSystemType.IncrementalSearchEnabled = True
        Me.nccmbHVACSystemType.LeftMargin = 3
        Me.nccmbHVACSystemType.ParentColumn = Nothing
        '
        'tcDemandSystem
        '
        Me.tcDemandSystem.Header = "System"
        Me.tcDemandSystem.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDemandSystem.TooltipText = Nothing
        Me.tcDemandSystem.Width = 300
        '
        'tcDemandType
        '
        Me.tcDemandType.Header = "Demand Control Type"
        Me.tcDemandType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDemandType.TooltipText = Nothing
        Me.tcDemandType.Width = 300
        '
        'nodDemandIcon
        '
        Me.nodDemandIcon.DataPropertyName = "Image"
        Me.nodDemandIcon.LeftMargin = 1
        Me.nodDemandIcon.ParentColumn = Me.tcDemandSystem
        '
        'nodDemandName
        '
        Me.nodDemandName.DataPropertyName = "Text"
        Me.nodDemandName.EditEnabled = False
        Me.nodDemandName.IncrementalSearchEnabled = True
        Me.nodDemandName.LeftMargin = 3
        Me.nodDemandName.ParentColumn = Me.tcDemandSystem
        Me.nodDemandName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodDemandType
        '
        Me.nodDemandType.DataPropertyName = "Type"
        Me.nodDemandType.EditEnabled = False
        Me.nodDemandType.IncrementalSearchEnabled = True
        Me.nodDemandType.LeftMargin = 3
        Me.nodDemandType.ParentColumn = Me.tcDemandType
        Me.nodDemandType.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'frmTBDWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(779, 680)
        Me.Controls.Add(Me.WizardForm1)
        Me.Name = "frmTBDWizard"
        Me.ContextMenuBE.ResumeLayout(False)
        Me.ContextMenuDC.ResumeLayout(False)
        Me.ContextMenuSourceSet.ResumeLayout(False)
        Me.ContextMenuRefBuild.ResumeLayout(False)
        Me.WizardPageBase1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.WizardPageBase2.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.WizardPageBase3.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.WizardPageBase4.ResumeLayout(False)
        Me.WizardPageBase5.ResumeLayout(False)
        Me.WizardPageBase5.PerformLayout()
        Me.WizardPageBase6.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.WizardPageBase7.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.WizardPageBase9.ResumeLayout(False)
        Me.tlpHVACSetup.ResumeLayout(False)
        Me.flpActive.ResumeLayout(False)
        Me.flpActive.PerformLayout()
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.flpButtons.ResumeLayout(False)
        Me.WizardPageBase10.ResumeLayout(False)
        Me.tlpTabControlHider.ResumeLayout(False)
        Me.tcBRUCKL.ResumeLayout(False)
        Me.TabGeneral.ResumeLayout(False)
        Me.TabGeneral.PerformLayout()
        Me.TabProjDetails.ResumeLayout(False)
        Me.TabProjDetails.PerformLayout()
        Me.TabCertDetails.ResumeLayout(False)
        Me.TabCertDetails.PerformLayout()
        Me.TabEmployerDetails.ResumeLayout(False)
        Me.TabEmployerDetails.PerformLayout()
        Me.TabAirConditioningQuestionaire.ResumeLayout(False)
        Me.TabAirConditioningQuestionaire.PerformLayout()
        Me.TabRecommendations.ResumeLayout(False)
        Me.tlpRecommendations.ResumeLayout(False)
        Me.WizardPageBase8.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
