<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHost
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHost))
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.WizardForm1 = New EDSL.Controls.Wizard.WizardForm()
        Me.WizardWelcomePage1 = New EDSL.Controls.Wizard.WizardWelcomePage()
        Me.WizardPageBase11 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.tlpSetup = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpOptions = New System.Windows.Forms.TableLayoutPanel()
        Me.radNew = New System.Windows.Forms.RadioButton()
        Me.cmbPlantroom = New System.Windows.Forms.ComboBox()
        Me.radOld = New System.Windows.Forms.RadioButton()
        Me.lblPlantroom = New System.Windows.Forms.Label()
        Me.radCurrent = New System.Windows.Forms.RadioButton()
        Me.WizardPageBase10 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lvwTSD = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnAddTSD = New System.Windows.Forms.Button()
        Me.lblImport = New System.Windows.Forms.Label()
        Me.progImport = New System.Windows.Forms.ProgressBar()
        Me.WizardPageBase12 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.tlpImport = New System.Windows.Forms.TableLayoutPanel()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.txtImport = New System.Windows.Forms.TextBox()
        Me.lblImportDone = New System.Windows.Forms.Label()
        Me.WizardPageBase1 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlStage11 = New TPDx.pnlStageZones()
        Me.WizardPageBase2 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlStage21 = New TPDx.pnlStageSystems()
        Me.WizardPageBase4 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlStage32 = New TPDx.pnlStageHeatCircs()
        Me.WizardPageBase5 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlStage41 = New TPDx.pnlStageCoolCircs()
        Me.WizardPageBase6 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlStage51 = New TPDx.pnlStageDHWCircs()
        Me.WizardPageBase8 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlRenewables = New TPDx.pnlStageRenewables()
        Me.WizardPageBase7 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlFuelSrcs = New TPDx.pnlStageFuelSources()
        Me.WizardPageBase9 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlStageDesignConds1 = New TPDx.pnlStageDesignConds()
        Me.WizardPageBase3 = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlStage31 = New TPDx.pnlStageExport()
        Me.dlgTPDx = New System.Windows.Forms.OpenFileDialog()
        Me.dlgTplp = New System.Windows.Forms.OpenFileDialog()
        Me.WizardPageBase11.SuspendLayout()
        Me.tlpSetup.SuspendLayout()
        Me.tlpOptions.SuspendLayout()
        Me.WizardPageBase10.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.WizardPageBase12.SuspendLayout()
        Me.tlpImport.SuspendLayout()
        Me.WizardPageBase1.SuspendLayout()
        Me.WizardPageBase2.SuspendLayout()
        Me.WizardPageBase4.SuspendLayout()
        Me.WizardPageBase5.SuspendLayout()
        Me.WizardPageBase6.SuspendLayout()
        Me.WizardPageBase8.SuspendLayout()
        Me.WizardPageBase7.SuspendLayout()
        Me.WizardPageBase9.SuspendLayout()
        Me.WizardPageBase3.SuspendLayout()
        Me.SuspendLayout()
        '
        'dlgOpen
        '
        Me.dlgOpen.DefaultExt = "tsd"
        Me.dlgOpen.Filter = "Tas Results Files (*.tsd)|*.tsd"
        Me.dlgOpen.Title = "Add tsd..."
        '
        'WizardForm1
        '
        Me.WizardForm1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardForm1.Location = New System.Drawing.Point(0, 0)
        Me.WizardForm1.Name = "WizardForm1"
        Me.WizardForm1.PageIndex = 1
        Me.WizardForm1.Pages.AddRange(New EDSL.Controls.Wizard.WizardPageBase() {Me.WizardWelcomePage1, Me.WizardPageBase11, Me.WizardPageBase10, Me.WizardPageBase12, Me.WizardPageBase1, Me.WizardPageBase2, Me.WizardPageBase4, Me.WizardPageBase5, Me.WizardPageBase6, Me.WizardPageBase8, Me.WizardPageBase7, Me.WizardPageBase9, Me.WizardPageBase3})
        Me.WizardForm1.Size = New System.Drawing.Size(707, 523)
        Me.WizardForm1.TabIndex = 0
        '
        'WizardWelcomePage1
        '
        Me.WizardWelcomePage1.BackColor = System.Drawing.Color.White
        Me.WizardWelcomePage1.Description = ""
        Me.WizardWelcomePage1.Description2 = "This tool will guide you through the steps to set up systems and plantrooms from a" & _
    " library of common configurations."
        Me.WizardWelcomePage1.HeaderImage = CType(resources.GetObject("WizardWelcomePage1.HeaderImage"), System.Drawing.Image)
        Me.WizardWelcomePage1.Index = 0
        Me.WizardWelcomePage1.Name = "WizardWelcomePage1"
        Me.WizardWelcomePage1.Size = New System.Drawing.Size(707, 476)
        Me.WizardWelcomePage1.TabIndex = 0
        Me.WizardWelcomePage1.Title = "Welcome to the Tas Systems Project Wizard"
        Me.WizardWelcomePage1.WizardPageParent = Me.WizardForm1
        '
        'WizardPageBase11
        '
        Me.WizardPageBase11.Controls.Add(Me.tlpSetup)
        Me.WizardPageBase11.Description = "Select whether to create a new project or import an existing one."
        Me.WizardPageBase11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase11.Index = 1
        Me.WizardPageBase11.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase11.Name = "WizardPageBase11"
        Me.WizardPageBase11.Size = New System.Drawing.Size(691, 412)
        Me.WizardPageBase11.TabIndex = 0
        Me.WizardPageBase11.Title = "Project Type"
        Me.WizardPageBase11.WizardPageParent = Me.WizardForm1
        '
        'tlpSetup
        '
        Me.tlpSetup.ColumnCount = 3
        Me.tlpSetup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpSetup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 600.0!))
        Me.tlpSetup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpSetup.Controls.Add(Me.tlpOptions, 1, 1)
        Me.tlpSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpSetup.Location = New System.Drawing.Point(0, 0)
        Me.tlpSetup.Name = "tlpSetup"
        Me.tlpSetup.RowCount = 3
        Me.tlpSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.tlpSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
        Me.tlpSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpSetup.Size = New System.Drawing.Size(691, 412)
        Me.tlpSetup.TabIndex = 1
        '
        'tlpOptions
        '
        Me.tlpOptions.ColumnCount = 2
        Me.tlpOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpOptions.Controls.Add(Me.radNew, 0, 0)
        Me.tlpOptions.Controls.Add(Me.cmbPlantroom, 1, 3)
        Me.tlpOptions.Controls.Add(Me.radOld, 0, 1)
        Me.tlpOptions.Controls.Add(Me.lblPlantroom, 0, 3)
        Me.tlpOptions.Controls.Add(Me.radCurrent, 0, 2)
        Me.tlpOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpOptions.Location = New System.Drawing.Point(45, 50)
        Me.tlpOptions.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpOptions.Name = "tlpOptions"
        Me.tlpOptions.RowCount = 4
        Me.tlpOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.tlpOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.tlpOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpOptions.Size = New System.Drawing.Size(600, 180)
        Me.tlpOptions.TabIndex = 3
        '
        'radNew
        '
        Me.radNew.AutoSize = True
        Me.radNew.Checked = True
        Me.tlpOptions.SetColumnSpan(Me.radNew, 2)
        Me.radNew.Location = New System.Drawing.Point(3, 3)
        Me.radNew.Name = "radNew"
        Me.radNew.Size = New System.Drawing.Size(123, 17)
        Me.radNew.TabIndex = 0
        Me.radNew.TabStop = True
        Me.radNew.Text = "Create a new project"
        Me.radNew.UseVisualStyleBackColor = True
        '
        'cmbPlantroom
        '
        Me.cmbPlantroom.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbPlantroom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPlantroom.Enabled = False
        Me.cmbPlantroom.FormattingEnabled = True
        Me.cmbPlantroom.Location = New System.Drawing.Point(103, 154)
        Me.cmbPlantroom.Name = "cmbPlantroom"
        Me.cmbPlantroom.Size = New System.Drawing.Size(208, 21)
        Me.cmbPlantroom.TabIndex = 3
        '
        'radOld
        '
        Me.radOld.AutoSize = True
        Me.tlpOptions.SetColumnSpan(Me.radOld, 2)
        Me.radOld.Location = New System.Drawing.Point(3, 63)
        Me.radOld.Name = "radOld"
        Me.radOld.Size = New System.Drawing.Size(165, 17)
        Me.radOld.TabIndex = 1
        Me.radOld.Text = "Import an existing tpdx project"
        Me.radOld.UseVisualStyleBackColor = True
        '
        'lblPlantroom
        '
        Me.lblPlantroom.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblPlantroom.AutoSize = True
        Me.lblPlantroom.Enabled = False
        Me.lblPlantroom.Location = New System.Drawing.Point(43, 158)
        Me.lblPlantroom.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.lblPlantroom.Name = "lblPlantroom"
        Me.lblPlantroom.Size = New System.Drawing.Size(54, 13)
        Me.lblPlantroom.TabIndex = 4
        Me.lblPlantroom.Text = "Plantroom"
        '
        'radCurrent
        '
        Me.radCurrent.AutoSize = True
        Me.tlpOptions.SetColumnSpan(Me.radCurrent, 2)
        Me.radCurrent.Location = New System.Drawing.Point(3, 123)
        Me.radCurrent.Name = "radCurrent"
        Me.radCurrent.Size = New System.Drawing.Size(186, 17)
        Me.radCurrent.TabIndex = 2
        Me.radCurrent.Text = "Modify the active Systems project."
        Me.radCurrent.UseVisualStyleBackColor = True
        '
        'WizardPageBase10
        '
        Me.WizardPageBase10.Controls.Add(Me.TableLayoutPanel1)
        Me.WizardPageBase10.Description = "Select which files will be used for creating the project."
        Me.WizardPageBase10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase10.Index = 2
        Me.WizardPageBase10.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase10.Name = "WizardPageBase10"
        Me.WizardPageBase10.Size = New System.Drawing.Size(691, 412)
        Me.WizardPageBase10.TabIndex = 0
        Me.WizardPageBase10.Title = "Project Setup"
        Me.WizardPageBase10.WizardPageParent = Me.WizardForm1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 80.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lvwTSD, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAddTSD, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblImport, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.progImport, 1, 3)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(691, 412)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'lvwTSD
        '
        Me.lvwTSD.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.TableLayoutPanel1.SetColumnSpan(Me.lvwTSD, 2)
        Me.lvwTSD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwTSD.Location = New System.Drawing.Point(64, 53)
        Me.lvwTSD.Name = "lvwTSD"
        Me.lvwTSD.Size = New System.Drawing.Size(561, 194)
        Me.lvwTSD.TabIndex = 0
        Me.lvwTSD.UseCompatibleStateImageBehavior = False
        Me.lvwTSD.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Results File (tsd)"
        Me.ColumnHeader1.Width = 250
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Building Designer File (tbd)"
        Me.ColumnHeader2.Width = 250
        '
        'btnAddTSD
        '
        Me.btnAddTSD.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddTSD.Location = New System.Drawing.Point(556, 253)
        Me.btnAddTSD.Name = "btnAddTSD"
        Me.btnAddTSD.Size = New System.Drawing.Size(69, 22)
        Me.btnAddTSD.TabIndex = 1
        Me.btnAddTSD.Text = "Add .tsd"
        Me.btnAddTSD.UseVisualStyleBackColor = True
        '
        'lblImport
        '
        Me.lblImport.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblImport.AutoSize = True
        Me.lblImport.Location = New System.Drawing.Point(64, 257)
        Me.lblImport.Name = "lblImport"
        Me.lblImport.Size = New System.Drawing.Size(77, 13)
        Me.lblImport.TabIndex = 2
        Me.lblImport.Text = "[Import Details]"
        '
        'progImport
        '
        Me.progImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.progImport, 2)
        Me.progImport.Location = New System.Drawing.Point(64, 281)
        Me.progImport.Name = "progImport"
        Me.progImport.Size = New System.Drawing.Size(561, 22)
        Me.progImport.TabIndex = 3
        '
        'WizardPageBase12
        '
        Me.WizardPageBase12.Controls.Add(Me.tlpImport)
        Me.WizardPageBase12.Description = "Select the existing project to import."
        Me.WizardPageBase12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase12.Index = 3
        Me.WizardPageBase12.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase12.Name = "WizardPageBase12"
        Me.WizardPageBase12.Size = New System.Drawing.Size(691, 412)
        Me.WizardPageBase12.TabIndex = 0
        Me.WizardPageBase12.Title = "Project Setup"
        Me.WizardPageBase12.WizardPageParent = Me.WizardForm1
        '
        'tlpImport
        '
        Me.tlpImport.ColumnCount = 4
        Me.tlpImport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpImport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 400.0!))
        Me.tlpImport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.tlpImport.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpImport.Controls.Add(Me.btnImport, 2, 1)
        Me.tlpImport.Controls.Add(Me.txtImport, 1, 1)
        Me.tlpImport.Controls.Add(Me.lblImportDone, 1, 2)
        Me.tlpImport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpImport.Location = New System.Drawing.Point(0, 0)
        Me.tlpImport.Name = "tlpImport"
        Me.tlpImport.RowCount = 4
        Me.tlpImport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpImport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpImport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.tlpImport.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpImport.Size = New System.Drawing.Size(691, 412)
        Me.tlpImport.TabIndex = 0
        '
        'btnImport
        '
        Me.btnImport.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnImport.Location = New System.Drawing.Point(523, 138)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(24, 23)
        Me.btnImport.TabIndex = 2
        Me.btnImport.Text = "..."
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'txtImport
        '
        Me.txtImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtImport.Location = New System.Drawing.Point(123, 140)
        Me.txtImport.Name = "txtImport"
        Me.txtImport.ReadOnly = True
        Me.txtImport.Size = New System.Drawing.Size(394, 20)
        Me.txtImport.TabIndex = 3
        '
        'lblImportDone
        '
        Me.lblImportDone.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblImportDone.AutoSize = True
        Me.lblImportDone.Location = New System.Drawing.Point(274, 243)
        Me.lblImportDone.Name = "lblImportDone"
        Me.lblImportDone.Size = New System.Drawing.Size(91, 13)
        Me.lblImportDone.TabIndex = 4
        Me.lblImportDone.Text = "Import Successful"
        Me.lblImportDone.Visible = False
        '
        'WizardPageBase1
        '
        Me.WizardPageBase1.Controls.Add(Me.PnlStage11)
        Me.WizardPageBase1.Description = "Create System Groups by dragging zones or zone groups from the tree on the left " & _
    "to the tree on the right.  You may select several items at once by holding the c" & _
    "ontrol or shift keys."
        Me.WizardPageBase1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase1.Index = 4
        Me.WizardPageBase1.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase1.Name = "WizardPageBase1"
        Me.WizardPageBase1.Size = New System.Drawing.Size(691, 412)
        Me.WizardPageBase1.TabIndex = 0
        Me.WizardPageBase1.Title = "Zone Assignment"
        Me.WizardPageBase1.WizardPageParent = Me.WizardForm1
        '
        'PnlStage11
        '
        Me.PnlStage11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlStage11.Location = New System.Drawing.Point(0, 0)
        Me.PnlStage11.Name = "PnlStage11"
        Me.PnlStage11.Size = New System.Drawing.Size(691, 412)
        Me.PnlStage11.TabIndex = 0
        '
        'WizardPageBase2
        '
        Me.WizardPageBase2.Controls.Add(Me.PnlStage21)
        Me.WizardPageBase2.Description = "Select and configure systems for the defined zone groupings."
        Me.WizardPageBase2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase2.Index = 5
        Me.WizardPageBase2.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase2.Name = "WizardPageBase2"
        Me.WizardPageBase2.Size = New System.Drawing.Size(691, 412)
        Me.WizardPageBase2.TabIndex = 0
        Me.WizardPageBase2.Title = "Air-side Configuration"
        Me.WizardPageBase2.WizardPageParent = Me.WizardForm1
        '
        'PnlStage21
        '
        Me.PnlStage21.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlStage21.Location = New System.Drawing.Point(0, 0)
        Me.PnlStage21.Name = "PnlStage21"
        Me.PnlStage21.Size = New System.Drawing.Size(691, 412)
        Me.PnlStage21.TabIndex = 0
        '
        'WizardPageBase4
        '
        Me.WizardPageBase4.Controls.Add(Me.PnlStage32)
        Me.WizardPageBase4.Description = "Create and configure heating circuits to serve all required components."
        Me.WizardPageBase4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase4.Index = 6
        Me.WizardPageBase4.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase4.Name = "WizardPageBase4"
        Me.WizardPageBase4.Size = New System.Drawing.Size(691, 412)
        Me.WizardPageBase4.TabIndex = 0
        Me.WizardPageBase4.Title = "Heating Circuit Configuration"
        Me.WizardPageBase4.WizardPageParent = Me.WizardForm1
        '
        'PnlStage32
        '
        Me.PnlStage32.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlStage32.Location = New System.Drawing.Point(0, 0)
        Me.PnlStage32.Name = "PnlStage32"
        Me.PnlStage32.Size = New System.Drawing.Size(691, 412)
        Me.PnlStage32.TabIndex = 0
        '
        'WizardPageBase5
        '
        Me.WizardPageBase5.Controls.Add(Me.PnlStage41)
        Me.WizardPageBase5.Description = "Create and configure cooling circuits to serve all required components."
        Me.WizardPageBase5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase5.Index = 7
        Me.WizardPageBase5.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase5.Name = "WizardPageBase5"
        Me.WizardPageBase5.Size = New System.Drawing.Size(691, 412)
        Me.WizardPageBase5.TabIndex = 0
        Me.WizardPageBase5.Title = "Cooling Circuit Configuration"
        Me.WizardPageBase5.WizardPageParent = Me.WizardForm1
        '
        'PnlStage41
        '
        Me.PnlStage41.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlStage41.Location = New System.Drawing.Point(0, 0)
        Me.PnlStage41.Name = "PnlStage41"
        Me.PnlStage41.Size = New System.Drawing.Size(691, 412)
        Me.PnlStage41.TabIndex = 0
        '
        'WizardPageBase6
        '
        Me.WizardPageBase6.Controls.Add(Me.PnlStage51)
        Me.WizardPageBase6.Description = "Create and configure domestic hot water circuits to serve all required zones."
        Me.WizardPageBase6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase6.Index = 8
        Me.WizardPageBase6.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase6.Name = "WizardPageBase6"
        Me.WizardPageBase6.Size = New System.Drawing.Size(691, 412)
        Me.WizardPageBase6.TabIndex = 0
        Me.WizardPageBase6.Title = "DHW Circuit Configuration"
        Me.WizardPageBase6.WizardPageParent = Me.WizardForm1
        '
        'PnlStage51
        '
        Me.PnlStage51.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlStage51.Location = New System.Drawing.Point(0, 0)
        Me.PnlStage51.Name = "PnlStage51"
        Me.PnlStage51.Size = New System.Drawing.Size(691, 412)
        Me.PnlStage51.TabIndex = 0
        '
        'WizardPageBase8
        '
        Me.WizardPageBase8.Controls.Add(Me.PnlRenewables)
        Me.WizardPageBase8.Description = "Create and configure renewables."
        Me.WizardPageBase8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase8.Index = 9
        Me.WizardPageBase8.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase8.Name = "WizardPageBase8"
        Me.WizardPageBase8.Size = New System.Drawing.Size(691, 412)
        Me.WizardPageBase8.TabIndex = 0
        Me.WizardPageBase8.Title = "Renewables Configuration"
        Me.WizardPageBase8.WizardPageParent = Me.WizardForm1
        '
        'PnlRenewables
        '
        Me.PnlRenewables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlRenewables.Location = New System.Drawing.Point(0, 0)
        Me.PnlRenewables.Name = "PnlRenewables"
        Me.PnlRenewables.Size = New System.Drawing.Size(691, 412)
        Me.PnlRenewables.TabIndex = 0
        '
        'WizardPageBase7
        '
        Me.WizardPageBase7.Controls.Add(Me.PnlFuelSrcs)
        Me.WizardPageBase7.Description = "Create and configure fuel sources."
        Me.WizardPageBase7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase7.Index = 10
        Me.WizardPageBase7.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase7.Name = "WizardPageBase7"
        Me.WizardPageBase7.Size = New System.Drawing.Size(691, 412)
        Me.WizardPageBase7.TabIndex = 0
        Me.WizardPageBase7.Title = "Fuel Source Configuration"
        Me.WizardPageBase7.WizardPageParent = Me.WizardForm1
        '
        'PnlFuelSrcs
        '
        Me.PnlFuelSrcs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlFuelSrcs.Location = New System.Drawing.Point(0, 0)
        Me.PnlFuelSrcs.Name = "PnlFuelSrcs"
        Me.PnlFuelSrcs.Size = New System.Drawing.Size(691, 412)
        Me.PnlFuelSrcs.TabIndex = 0
        '
        'WizardPageBase9
        '
        Me.WizardPageBase9.Controls.Add(Me.PnlStageDesignConds1)
        Me.WizardPageBase9.Description = "Create and configure Design Conditions."
        Me.WizardPageBase9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase9.Index = 11
        Me.WizardPageBase9.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase9.Name = "WizardPageBase9"
        Me.WizardPageBase9.Size = New System.Drawing.Size(691, 412)
        Me.WizardPageBase9.TabIndex = 0
        Me.WizardPageBase9.Title = "Design Condition Configuration"
        Me.WizardPageBase9.WizardPageParent = Me.WizardForm1
        '
        'PnlStageDesignConds1
        '
        Me.PnlStageDesignConds1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlStageDesignConds1.Location = New System.Drawing.Point(0, 0)
        Me.PnlStageDesignConds1.Name = "PnlStageDesignConds1"
        Me.PnlStageDesignConds1.Size = New System.Drawing.Size(691, 412)
        Me.PnlStageDesignConds1.TabIndex = 0
        '
        'WizardPageBase3
        '
        Me.WizardPageBase3.Controls.Add(Me.PnlStage31)
        Me.WizardPageBase3.Description = "Select a filepath for the .tpd file that will be generated, then click 'Generate'" & _
    ". If a file already exists in the selected path, it will be overwritten and any d" & _
    "ata within it will be lost."
        Me.WizardPageBase3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase3.Index = 12
        Me.WizardPageBase3.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase3.Name = "WizardPageBase3"
        Me.WizardPageBase3.Size = New System.Drawing.Size(691, 412)
        Me.WizardPageBase3.TabIndex = 0
        Me.WizardPageBase3.Title = "File Creation"
        Me.WizardPageBase3.WizardPageParent = Me.WizardForm1
        '
        'PnlStage31
        '
        Me.PnlStage31.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlStage31.Location = New System.Drawing.Point(0, 0)
        Me.PnlStage31.Name = "PnlStage31"
        Me.PnlStage31.Size = New System.Drawing.Size(691, 412)
        Me.PnlStage31.TabIndex = 0
        '
        'dlgTPDx
        '
        Me.dlgTPDx.DefaultExt = "tpdx"
        Me.dlgTPDx.Filter = "tpdx Templates (*.tpdx)|*.tpdx"
        '
        'dlgTplp
        '
        Me.dlgTplp.DefaultExt = "tplp"
        Me.dlgTplp.Filter = "UKBR Studio Projects (*.tplp)|*.tplp"
        '
        'frmHost
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(707, 523)
        Me.Controls.Add(Me.WizardForm1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmHost"
        Me.ShowInTaskbar = False
        Me.Text = "Tas Systems Project Wizard"
        Me.WizardPageBase11.ResumeLayout(False)
        Me.tlpSetup.ResumeLayout(False)
        Me.tlpOptions.ResumeLayout(False)
        Me.tlpOptions.PerformLayout()
        Me.WizardPageBase10.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.WizardPageBase12.ResumeLayout(False)
        Me.tlpImport.ResumeLayout(False)
        Me.tlpImport.PerformLayout()
        Me.WizardPageBase1.ResumeLayout(False)
        Me.WizardPageBase2.ResumeLayout(False)
        Me.WizardPageBase4.ResumeLayout(False)
        Me.WizardPageBase5.ResumeLayout(False)
        Me.WizardPageBase6.ResumeLayout(False)
        Me.WizardPageBase8.ResumeLayout(False)
        Me.WizardPageBase7.ResumeLayout(False)
        Me.WizardPageBase9.ResumeLayout(False)
        Me.WizardPageBase3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PnlStage11 As TPDx.pnlStageZones
    Friend WithEvents PnlStage21 As TPDx.pnlStageSystems
    Friend WithEvents PnlStage31 As TPDx.pnlStageExport
    Friend WithEvents PnlStage32 As TPDx.pnlStageHeatCircs
    Friend WithEvents PnlStage41 As TPDx.pnlStageCoolCircs
    Friend WithEvents PnlStage51 As TPDx.pnlStageDHWCircs
    Friend WithEvents PnlFuelSrcs As TPDx.pnlStageFuelSources
    Friend WithEvents PnlRenewables As TPDx.pnlStageRenewables
    Private WithEvents WizardPageBase5 As EDSL.Controls.Wizard.WizardPageBase
    Private WithEvents WizardForm1 As EDSL.Controls.Wizard.WizardForm
    Private WithEvents WizardWelcomePage1 As EDSL.Controls.Wizard.WizardWelcomePage
    Private WithEvents WizardPageBase1 As EDSL.Controls.Wizard.WizardPageBase
    Private WithEvents WizardPageBase2 As EDSL.Controls.Wizard.WizardPageBase
    Private WithEvents WizardPageBase3 As EDSL.Controls.Wizard.WizardPageBase
    Private WithEvents WizardPageBase4 As EDSL.Controls.Wizard.WizardPageBase
    Private WithEvents WizardPageBase6 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardPageBase7 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardPageBase8 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardPageBase9 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents PnlStageDesignConds1 As TPDx.pnlStageDesignConds
    Friend WithEvents WizardPageBase10 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardPageBase11 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents tlpSetup As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents radNew As System.Windows.Forms.RadioButton
    Friend WithEvents radOld As System.Windows.Forms.RadioButton
    Friend WithEvents WizardPageBase12 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lvwTSD As System.Windows.Forms.ListView
    Friend WithEvents btnAddTSD As System.Windows.Forms.Button
    Friend WithEvents lblImport As System.Windows.Forms.Label
    Friend WithEvents progImport As System.Windows.Forms.ProgressBar
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tlpImport As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents dlgTPDx As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgTplp As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtImport As System.Windows.Forms.TextBox
    Friend WithEvents lblImportDone As System.Windows.Forms.Label
    Friend WithEvents radCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents tlpOptions As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmbPlantroom As System.Windows.Forms.ComboBox
    Friend WithEvents lblPlantroom As System.Windows.Forms.Label
End Class
