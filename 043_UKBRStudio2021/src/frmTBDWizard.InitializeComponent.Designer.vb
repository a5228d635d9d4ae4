Partial Class frmTBDWizard
    Inherits System.Windows.Forms.Form


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBDWizard))
        Me.ContextMenuBE = New System.Windows.Forms.ContextMenuStrip(components)
        Me.mnuBEWalls = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBECurtainWall = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBEWin = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBEFloors = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBEPitchedRoof = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBEFlatRoof = New System.Windows.Forms.ToolStripMenuItem()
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
        Me.btnUpdateTBD = New System.Windows.Forms.Button()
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
        Me.chkNatVentNoAperture = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblNumStoreys = New System.Windows.Forms.Label()
        Me.txtNumStoreys = New System.Windows.Forms.TextBox()
        Me.rbFoundationSpecify = New System.Windows.Forms.RadioButton()
        Me.rbFoundationCalculate = New System.Windows.Forms.RadioButton()
        Me.lblFoundationArea = New System.Windows.Forms.Label()
        Me.txtFoundationArea = New System.Windows.Forms.TextBox()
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
        Me.WizardPageBase11 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.tlpLSSetup = New System.Windows.Forms.TableLayoutPanel()
        Me.flpLSActive = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblLSActive = New System.Windows.Forms.Label()
        Me.lblLSName = New System.Windows.Forms.Label()
        Me.TableLayoutPanelLS = New System.Windows.Forms.TableLayoutPanel()
        Me.tvwLSSetups = New EDSL.Controls.Tree.TreeViewAdv()
        Me.tcLSName = New EDSL.Controls.Tree.TreeColumn()
        Me.tcLSDesc = New EDSL.Controls.Tree.TreeColumn()
        Me.nodLSActive = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nodLSName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nodLSDesc = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.flpLSButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnLSAdd = New System.Windows.Forms.Button()
        Me.btnLSCopy = New System.Windows.Forms.Button()
        Me.btnLSDel = New System.Windows.Forms.Button()
        Me.WizardPageBase7 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.tvaLighting = New EDSL.Controls.Tree.TreeViewAdv()
        Me.TreeColumn1 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn2 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn3 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn15 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn4 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn17 = New EDSL.Controls.Tree.TreeColumn()
        Me.tcLightingEfficiency = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn5 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn6 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn16 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn7 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn18 = New EDSL.Controls.Tree.TreeColumn()
        Me.TreeColumn19 = New EDSL.Controls.Tree.TreeColumn()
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
        Me.NodeTextBox20 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox21 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox16 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox8 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox9 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox10 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox11 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox12 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox15 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox17 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox18 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox19 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.toolstripLightingControl = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.cmbZGTFilter = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsButtonLightingControlExpand = New System.Windows.Forms.ToolStripButton()
        Me.tsButtonLightingControlCollapse = New System.Windows.Forms.ToolStripButton()
        Me.tsButtonLightingExcelOutput = New System.Windows.Forms.ToolStripButton()
        Me.tsButtonLightingExcelInput = New System.Windows.Forms.ToolStripButton()
        Me.txtLightingFilter = New System.Windows.Forms.TextBox()
        Me.lblLightingFilter = New System.Windows.Forms.Label()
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
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbTransactionType = New System.Windows.Forms.ComboBox()
        Me.lblSTER2002 = New System.Windows.Forms.Label()
        Me.lblEnglandEPCRating = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.CBS63APheatingcontrols = New System.Windows.Forms.CheckBox()
        Me.CBS63APtankinsulation = New System.Windows.Forms.CheckBox()
        Me.CBS63APloftaccess = New System.Windows.Forms.CheckBox()
        Me.CBS63APoldboiler = New System.Windows.Forms.CheckBox()
        Me.LabelS63_1 = New System.Windows.Forms.Label()
        Me.LabelS63_2 = New System.Windows.Forms.Label()
        Me.LabelS63_3 = New System.Windows.Forms.Label()
        Me.TBS63energy = New System.Windows.Forms.TextBox()
        Me.TBS63carbon = New System.Windows.Forms.TextBox()
        Me.GroupBoxS63ActionPlan = New System.Windows.Forms.GroupBox()
        Me.lblPotentialCO2 = New System.Windows.Forms.Label()
        Me.cmbLanguage = New System.Windows.Forms.ComboBox()
        Me.txtSTER2002 = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txtEnglandEPCRating = New System.Windows.Forms.TextBox()
        Me.cbEnglandEPCRating = New System.Windows.Forms.CheckBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txtPotentialCO2 = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.cmbMainHeatingFuel = New System.Windows.Forms.ComboBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.cmbBuildingEnvironment = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.cmbContextType = New System.Windows.Forms.ComboBox()
        Me.cmbNOSLevel = New System.Windows.Forms.ComboBox()
        Me.cmbIndexType = New System.Windows.Forms.ComboBox()
        Me.dtpInspectionDate = New System.Windows.Forms.DateTimePicker()
        Me.TabProjDetails = New System.Windows.Forms.TabPage()
        Me.tlpProjectDetails = New System.Windows.Forms.TableLayoutPanel()
        Me.txtProjName = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblPropertyRef = New System.Windows.Forms.Label()
        Me.chkLENI = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtPropertyRef = New System.Windows.Forms.TextBox()
        Me.chkAlt6 = New System.Windows.Forms.CheckBox()
        Me.chkAlt5 = New System.Windows.Forms.CheckBox()
        Me.txtAddress1 = New System.Windows.Forms.TextBox()
        Me.chkAlt4 = New System.Windows.Forms.CheckBox()
        Me.txtAddress2 = New System.Windows.Forms.TextBox()
        Me.chkAlt3 = New System.Windows.Forms.CheckBox()
        Me.txtAddress3 = New System.Windows.Forms.TextBox()
        Me.chkAlt2 = New System.Windows.Forms.CheckBox()
        Me.txtProjCity = New System.Windows.Forms.TextBox()
        Me.chkAlt1 = New System.Windows.Forms.CheckBox()
        Me.txtProjPostcode = New System.Windows.Forms.TextBox()
        Me.cmbProjBuildType = New System.Windows.Forms.ComboBox()
        Me.cmbProjBuildStage = New System.Windows.Forms.ComboBox()
        Me.cmbProjBuildCat = New System.Windows.Forms.ComboBox()
        Me.txtAddress0 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtAncillaryFan = New System.Windows.Forms.TextBox()
        Me.txtAncillaryPump = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TabCertDetails = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtCertName = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.txtCertEmail = New System.Windows.Forms.TextBox()
        Me.lblEPCGenCode = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.txtAccreditationSchemeWeb = New System.Windows.Forms.TextBox()
        Me.txtCertTelephone = New System.Windows.Forms.TextBox()
        Me.txtCertAddress = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.txtCertCity = New System.Windows.Forms.TextBox()
        Me.txtCertPostcode = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtAccreditationScheme = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.cmbQualifications = New System.Windows.Forms.ComboBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtAssesorNumber = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtEPCgenCode = New System.Windows.Forms.TextBox()
        Me.chkEPCgenkey = New System.Windows.Forms.CheckBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.btnSaveCertifierDetails = New System.Windows.Forms.Button()
        Me.btnLoadCertifierDetails = New System.Windows.Forms.Button()
        Me.TabEmployerDetails = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtEmployerName = New System.Windows.Forms.TextBox()
        Me.txtEmployerAddress = New System.Windows.Forms.TextBox()
        Me.cmbRelatedPartyDisclosure = New System.Windows.Forms.ComboBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.dtpInsuranceExpiryDate = New System.Windows.Forms.DateTimePicker()
        Me.txtInsurer = New System.Windows.Forms.TextBox()
        Me.dtpInsuranceStartDate = New System.Windows.Forms.DateTimePicker()
        Me.txtInsurancePolicyNumber = New System.Windows.Forms.TextBox()
        Me.txtInsurancePILimit = New System.Windows.Forms.TextBox()
        Me.btnSaveEmployerDetails = New System.Windows.Forms.Button()
        Me.btnLoadEmployerDetails = New System.Windows.Forms.Button()
        Me.TabAirConditioningQuestionaire = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbAirCon = New System.Windows.Forms.ComboBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.cmbAirConInspection = New System.Windows.Forms.ComboBox()
        Me.txtExactTotalRatedOutput = New System.Windows.Forms.TextBox()
        Me.cmbRatedOutput = New System.Windows.Forms.ComboBox()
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
        Me.PnlGeneration1 = New pnlGeneration()
        Me.tcRefSourceTBD = New EDSL.Controls.Tree.TreeColumn()
        Me.tcRefType = New EDSL.Controls.Tree.TreeColumn()
        Me.TBDIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.SourceTBDName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.ReferenceType = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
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
        Me.tlpENGEPC = New System.Windows.Forms.TableLayoutPanel()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ContextMenuBE.SuspendLayout()
        Me.ContextMenuDC.SuspendLayout()
        Me.ContextMenuSourceSet.SuspendLayout()
        Me.ContextMenuRefBuild.SuspendLayout()
        Me.WizardPageBase1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.WizardPageBase2.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.WizardPageBase3.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.WizardPageBase4.SuspendLayout()
        Me.WizardPageBase5.SuspendLayout()
        Me.WizardPageBase6.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.WizardPageBase11.SuspendLayout()
        Me.tlpLSSetup.SuspendLayout()
        Me.flpLSActive.SuspendLayout()
        Me.TableLayoutPanelLS.SuspendLayout()
        Me.flpLSButtons.SuspendLayout()
        Me.WizardPageBase7.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.toolstripLightingControl.SuspendLayout()
        Me.WizardPageBase9.SuspendLayout()
        Me.tlpHVACSetup.SuspendLayout()
        Me.flpActive.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.flpButtons.SuspendLayout()
        Me.WizardPageBase10.SuspendLayout()
        Me.tlpTabControlHider.SuspendLayout()
        Me.tcBRUCKL.SuspendLayout()
        Me.TabGeneral.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TabProjDetails.SuspendLayout()
        Me.tlpProjectDetails.SuspendLayout()
        Me.TabCertDetails.SuspendLayout()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.TabEmployerDetails.SuspendLayout()
        Me.TableLayoutPanel10.SuspendLayout()
        Me.TabAirConditioningQuestionaire.SuspendLayout()
        Me.TableLayoutPanel11.SuspendLayout()
        Me.TabRecommendations.SuspendLayout()
        Me.tlpRecommendations.SuspendLayout()
        Me.WizardPageBase8.SuspendLayout()
        Me.GroupBoxS63ActionPlan.SuspendLayout()
        Me.tlpENGEPC.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuBE
        '
        Me.ContextMenuBE.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuBEWalls, Me.mnuBECurtainWall, Me.mnuBEWin, Me.mnuBEFloors, Me.mnuBEPitchedRoof, Me.mnuBEFlatRoof, Me.mnuBERooflights, Me.mnuBERoofWin, Me.ToolStripSeparator1, Me.mnuBEIntWalls, Me.mnuBEIntWin, Me.mnuBEIntFloors, Me.ToolStripSeparator2, Me.mnuBEPedDoors, Me.mnuBEDisplayWin, Me.mnuBEVehAccDoors, Me.mnuBEHUEDoors, Me.ToolStripSeparator3, Me.mnuBEUnassigned})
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
        'mnuBEPitchedRoof
        '
        Me.mnuBEPitchedRoof.Name = "mnuBEPitchedRoof"
        Me.mnuBEPitchedRoof.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEPitchedRoof.Text = "Pitched Roof"
        '
        'mnuBEFlatRoof
        '
        Me.mnuBEFlatRoof.Name = "mnuBEFlatRoof"
        Me.mnuBEFlatRoof.Size = New System.Drawing.Size(219, 22)
        Me.mnuBEFlatRoof.Text = "Flat Roof"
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
        Me.WizardForm1.PageIndex = 1
        Me.WizardForm1.Pages.AddRange(New EDSL.Controls.Wizard.WizardPageBase() {Me.WizardPageBase1, Me.WizardPageBase2, Me.WizardPageBase3, Me.WizardPageBase4, Me.WizardPageBase5, Me.WizardPageBase6, Me.WizardPageBase11, Me.WizardPageBase7, Me.WizardPageBase9, Me.WizardPageBase10, Me.WizardPageBase8})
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
        Me.TableLayoutPanel1.ColumnCount = 5
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 90.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 5.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ProgressBar1, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.tvaSourceTBD, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProg, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.tvwRpt, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblRpt, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSourceTBD, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnUpdateTBD, 3, 2)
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
        Me.TableLayoutPanel1.SetColumnSpan(Me.tvaSourceTBD, 3)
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
        Me.tcSource.Width = Panel1MinWidth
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
        Me.TableLayoutPanel1.SetColumnSpan(Me.tvwRpt, 3)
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
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblRpt, 2)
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
        'btnUpdateTBD
        '
        Me.btnUpdateTBD.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnUpdateTBD.Location = New System.Drawing.Point(647, 172)
        Me.btnUpdateTBD.Name = "btnUpdateTBD"
        Me.btnUpdateTBD.Size = New System.Drawing.Size(131, 23)
        Me.btnUpdateTBD.TabIndex = 8
        Me.btnUpdateTBD.Text = "Update Source TBD"
        Me.btnUpdateTBD.UseVisualStyleBackColor = True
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
        Me.TableLayoutPanel4.Controls.Add(Me.cmbModularADL2T3, 1, 12)
        Me.TableLayoutPanel4.Controls.Add(Me.cmbModularYears, 1, 11)
        Me.TableLayoutPanel4.Controls.Add(Me.chkModular, 1, 10)
        Me.TableLayoutPanel4.Controls.Add(Me.cmbElecPowerFactor, 1, 9)
        Me.TableLayoutPanel4.Controls.Add(Me.chkHVACMonitoring, 1, 8)
        Me.TableLayoutPanel4.Controls.Add(Me.chkLightMetering, 1, 7)
        Me.TableLayoutPanel4.Controls.Add(Me.chkAccreditedConstructions, 1, 6)
        Me.TableLayoutPanel4.Controls.Add(Me.chkDoPartL, 1, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.chkDoEPC, 2, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.cmbCountry, 1, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.txtNCMVersion, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.lblModularADL2T3, 0, 12)
        Me.TableLayoutPanel4.Controls.Add(Me.lblModularYears, 0, 11)
        Me.TableLayoutPanel4.Controls.Add(Me.Label30, 0, 9)
        Me.TableLayoutPanel4.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.chkNatVentNoAperture, 1, 5)
        Me.TableLayoutPanel4.Controls.Add(Me.GroupBox1, 0, 14)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 15
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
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
        Me.cmbModularADL2T3.Location = New System.Drawing.Point(251, 378)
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
        Me.cmbModularYears.Location = New System.Drawing.Point(251, 344)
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
        Me.chkModular.Location = New System.Drawing.Point(251, 314)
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
        Me.cmbElecPowerFactor.Location = New System.Drawing.Point(251, 280)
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
        Me.chkHVACMonitoring.Location = New System.Drawing.Point(251, 250)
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
        Me.chkLightMetering.Location = New System.Drawing.Point(251, 220)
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
        Me.chkAccreditedConstructions.Location = New System.Drawing.Point(251, 190)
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
        Me.chkDoPartL.Location = New System.Drawing.Point(251, 104)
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
        Me.chkDoEPC.Location = New System.Drawing.Point(351, 104)
        Me.chkDoEPC.Margin = New System.Windows.Forms.Padding(3, 3, 3, 30)
        Me.chkDoEPC.Name = "chkDoEPC"
        Me.chkDoEPC.Size = New System.Drawing.Size(47, 17)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
    End Sub

End Class
