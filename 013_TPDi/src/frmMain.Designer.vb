Imports EDSL.Controls.Wizard

Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.bgwImport = New System.ComponentModel.BackgroundWorker()
        Me.wzdImport = New EDSL.Controls.Wizard.WizardForm()
        Me.wzdWelcome = New EDSL.Controls.Wizard.WizardWelcomePage()
        Me.wzdPageDatabasePath = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlDatabasePath = New TPDi.pnlDatabasePath()
        Me.wzdPagePlant = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlPlantSide = New TPDi.pnlPlantSide()
        Me.wzdPageAir = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlAirSide = New TPDi.pnlAirSide()
        Me.wzdPageBoilers = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlBoilers = New TPDi.pnlBoilers()
        Me.wzdPageExchangers = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlExchangers1 = New TPDi.pnlExchangers()
        Me.wzdPageChilledBeams = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PnlChilledBeams1 = New TPDi.pnlChilledBeams()
        Me.wzdFinish = New EDSL.Controls.Wizard.WizardFinalPage()
        Me.tcManufacturer = New EDSL.Controls.Tree.TreeColumn()
        Me.tcDXCoil = New EDSL.Controls.Tree.TreeColumn()
        Me.tcSize = New EDSL.Controls.Tree.TreeColumn()
        Me.nManuLogo = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nManu = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nDXCoilName = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nSize = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.Manufacturer = New EDSL.Controls.Tree.TreeColumn()
        Me.OutdoorUnit = New EDSL.Controls.Tree.TreeColumn()
        Me.CoolingCapacity = New EDSL.Controls.Tree.TreeColumn()
        Me.CoolingInput = New EDSL.Controls.Tree.TreeColumn()
        Me.HeatingCapacity = New EDSL.Controls.Tree.TreeColumn()
        Me.HeatingInput = New EDSL.Controls.Tree.TreeColumn()
        Me.nManufacturerIcon = New EDSL.Controls.Tree.NodeControls.NodeIcon()
        Me.nManufacturer = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nOutdoorUnit = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCoolingCapacity = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nCoolingInput = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nHeatingCapacity = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.nHeatingInput = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeTextBox1 = New EDSL.Controls.Tree.NodeControls.NodeTextBox()
        Me.wzdPageDatabasePath.SuspendLayout()
        Me.wzdPagePlant.SuspendLayout()
        Me.wzdPageAir.SuspendLayout()
        Me.wzdPageBoilers.SuspendLayout()
        Me.wzdPageExchangers.SuspendLayout()
        Me.SuspendLayout()
        '
        'bgwImport
        '
        Me.bgwImport.WorkerReportsProgress = True
        Me.bgwImport.WorkerSupportsCancellation = True
        '
        'wzdImport
        '
        Me.wzdImport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzdImport.Location = New System.Drawing.Point(0, 0)
        Me.wzdImport.Name = "wzdImport"
        Me.wzdImport.PageIndex = 5
        Me.wzdImport.Pages.AddRange(New EDSL.Controls.Wizard.WizardPageBase() {Me.wzdWelcome, Me.wzdPageDatabasePath, Me.wzdPagePlant, Me.wzdPageAir, Me.wzdPageBoilers, Me.wzdPageExchangers, Me.wzdPageChilledBeams, Me.wzdFinish})
        Me.wzdImport.Size = New System.Drawing.Size(992, 672)
        Me.wzdImport.TabIndex = 10
        '
        'wzdWelcome
        '
        Me.wzdWelcome.BackColor = System.Drawing.Color.White
        Me.wzdWelcome.Description = ""
        Me.wzdWelcome.Description2 = "This tool will guide you through the steps to import manufacturer-defined perform" &
    "ance maps into your components."
        Me.wzdWelcome.HeaderImage = CType(resources.GetObject("wzdWelcome.HeaderImage"), System.Drawing.Image)
        Me.wzdWelcome.Index = 0
        Me.wzdWelcome.Name = "wzdWelcome"
        Me.wzdWelcome.Size = New System.Drawing.Size(992, 625)
        Me.wzdWelcome.TabIndex = 0
        Me.wzdWelcome.Title = "Welcome to the Tas Systems Manufacturer Data Wizard"
        Me.wzdWelcome.WizardPageParent = Me.wzdImport
        '
        'wzdPageDatabasePath
        '
        Me.wzdPageDatabasePath.Controls.Add(Me.PnlDatabasePath)
        Me.wzdPageDatabasePath.Description = "Navigate to the location of the TPDI database on your computer or network"
        Me.wzdPageDatabasePath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzdPageDatabasePath.Index = 1
        Me.wzdPageDatabasePath.Location = New System.Drawing.Point(0, 0)
        Me.wzdPageDatabasePath.Name = "wzdPageDatabasePath"
        Me.wzdPageDatabasePath.Size = New System.Drawing.Size(976, 561)
        Me.wzdPageDatabasePath.TabIndex = 0
        Me.wzdPageDatabasePath.Title = "Select Database Path"
        Me.wzdPageDatabasePath.WizardPageParent = Me.wzdImport
        '
        'PnlDatabasePath
        '
        Me.PnlDatabasePath.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlDatabasePath.Location = New System.Drawing.Point(0, 0)
        Me.PnlDatabasePath.Name = "PnlDatabasePath"
        Me.PnlDatabasePath.Size = New System.Drawing.Size(976, 561)
        Me.PnlDatabasePath.TabIndex = 0
        '
        'wzdPagePlant
        '
        Me.wzdPagePlant.Controls.Add(Me.PnlPlantSide)
        Me.wzdPagePlant.Description = "Drag database entries onto your heat pump components"
        Me.wzdPagePlant.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzdPagePlant.Index = 2
        Me.wzdPagePlant.Location = New System.Drawing.Point(0, 0)
        Me.wzdPagePlant.Name = "wzdPagePlant"
        Me.wzdPagePlant.Size = New System.Drawing.Size(976, 561)
        Me.wzdPagePlant.TabIndex = 0
        Me.wzdPagePlant.Title = "Select Heat Pumps"
        Me.wzdPagePlant.WizardPageParent = Me.wzdImport
        '
        'PnlPlantSide
        '
        Me.PnlPlantSide.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlPlantSide.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlPlantSide.Location = New System.Drawing.Point(0, 0)
        Me.PnlPlantSide.Name = "PnlPlantSide"
        Me.PnlPlantSide.Size = New System.Drawing.Size(976, 561)
        Me.PnlPlantSide.TabIndex = 0
        '
        'wzdPageAir
        '
        Me.wzdPageAir.Controls.Add(Me.PnlAirSide)
        Me.wzdPageAir.Description = "Drag database entries onto your DX coil components"
        Me.wzdPageAir.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzdPageAir.Index = 3
        Me.wzdPageAir.Location = New System.Drawing.Point(0, 0)
        Me.wzdPageAir.Name = "wzdPageAir"
        Me.wzdPageAir.Size = New System.Drawing.Size(976, 561)
        Me.wzdPageAir.TabIndex = 0
        Me.wzdPageAir.Title = "Select DX Coils"
        Me.wzdPageAir.WizardPageParent = Me.wzdImport
        '
        'PnlAirSide
        '
        Me.PnlAirSide.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlAirSide.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlAirSide.Location = New System.Drawing.Point(0, 0)
        Me.PnlAirSide.Name = "PnlAirSide"
        Me.PnlAirSide.Size = New System.Drawing.Size(976, 561)
        Me.PnlAirSide.TabIndex = 0
        '
        'wzdPageBoilers
        '
        Me.wzdPageBoilers.Controls.Add(Me.PnlBoilers)
        Me.wzdPageBoilers.Description = "Drag database entries onto your boiler components"
        Me.wzdPageBoilers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzdPageBoilers.Index = 4
        Me.wzdPageBoilers.Location = New System.Drawing.Point(0, 0)
        Me.wzdPageBoilers.Name = "wzdPageBoilers"
        Me.wzdPageBoilers.Size = New System.Drawing.Size(976, 561)
        Me.wzdPageBoilers.TabIndex = 0
        Me.wzdPageBoilers.Title = "Select Boilers"
        Me.wzdPageBoilers.WizardPageParent = Me.wzdImport
        '
        'PnlBoilers
        '
        Me.PnlBoilers.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PnlBoilers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlBoilers.Location = New System.Drawing.Point(0, 0)
        Me.PnlBoilers.Name = "PnlBoilers"
        Me.PnlBoilers.Size = New System.Drawing.Size(976, 561)
        Me.PnlBoilers.TabIndex = 0
        '
        'wzdPageExchangers
        '
        Me.wzdPageExchangers.Controls.Add(Me.PnlExchangers1)
        Me.wzdPageExchangers.Description = "Drag database entries onto your recovery ventilator components"
        Me.wzdPageExchangers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzdPageExchangers.Index = 5
        Me.wzdPageExchangers.Location = New System.Drawing.Point(0, 0)
        Me.wzdPageExchangers.Name = "wzdPageExchangers"
        Me.wzdPageExchangers.Size = New System.Drawing.Size(976, 561)
        Me.wzdPageExchangers.TabIndex = 0
        Me.wzdPageExchangers.Title = "Select Recovery Ventilators"
        Me.wzdPageExchangers.WizardPageParent = Me.wzdImport
        '
        'PnlExchangers1
        '
        Me.PnlExchangers1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlExchangers1.Location = New System.Drawing.Point(0, 0)
        Me.PnlExchangers1.Name = "PnlExchangers1"
        Me.PnlExchangers1.Size = New System.Drawing.Size(976, 561)
        Me.PnlExchangers1.TabIndex = 0
        '
        'wzdPageChilledBeams
        '
        Me.wzdPageChilledBeams.Controls.Add(Me.PnlChilledBeams1)
        Me.wzdPageChilledBeams.Description = "Drag database entries onto your chilled beam components"
        Me.wzdPageChilledBeams.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzdPageChilledBeams.Index = 6
        Me.wzdPageChilledBeams.Location = New System.Drawing.Point(0, 0)
        Me.wzdPageChilledBeams.Name = "wzdPageChilledBeams"
        Me.wzdPageChilledBeams.Size = New System.Drawing.Size(976, 561)
        Me.wzdPageChilledBeams.TabIndex = 0
        Me.wzdPageChilledBeams.Title = "Select Chilled Beams"
        Me.wzdPageChilledBeams.WizardPageParent = Me.wzdImport
        '
        'PnlChilledBeams1
        '
        Me.PnlChilledBeams1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlChilledBeams1.Location = New System.Drawing.Point(0, 0)
        Me.PnlChilledBeams1.Name = "PnlChilledBeams1"
        Me.PnlChilledBeams1.Size = New System.Drawing.Size(976, 561)
        Me.PnlChilledBeams1.TabIndex = 0
        '
        'wzdFinish
        '
        Me.wzdFinish.BackColor = System.Drawing.Color.White
        Me.wzdFinish.Description = Nothing
        Me.wzdFinish.Description2 = "To complete the import process, press Finish. To change the setup, press Back."
        Me.wzdFinish.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzdFinish.FinishPage = True
        Me.wzdFinish.HeaderImage = CType(resources.GetObject("wzdFinish.HeaderImage"), System.Drawing.Image)
        Me.wzdFinish.Index = 7
        Me.wzdFinish.Location = New System.Drawing.Point(0, 0)
        Me.wzdFinish.Name = "wzdFinish"
        Me.wzdFinish.Size = New System.Drawing.Size(992, 625)
        Me.wzdFinish.TabIndex = 0
        Me.wzdFinish.Title = "Finish"
        Me.wzdFinish.WelcomePage = True
        Me.wzdFinish.WizardPageParent = Me.wzdImport
        '
        'tcManufacturer
        '
        Me.tcManufacturer.Header = "Manufacturer"
        Me.tcManufacturer.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcManufacturer.TooltipText = Nothing
        Me.tcManufacturer.Width = 100
        '
        'tcDXCoil
        '
        Me.tcDXCoil.Header = "DX Coil Unit"
        Me.tcDXCoil.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDXCoil.TooltipText = Nothing
        Me.tcDXCoil.Width = 100
        '
        'tcSize
        '
        Me.tcSize.Header = "Size (kW)"
        Me.tcSize.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcSize.TooltipText = Nothing
        Me.tcSize.Width = 100
        '
        'nManuLogo
        '
        Me.nManuLogo.DataPropertyName = "ManufacturerLogo"
        Me.nManuLogo.LeftMargin = 1
        Me.nManuLogo.ParentColumn = Me.tcManufacturer
        '
        'nManu
        '
        Me.nManu.DataPropertyName = "Manufacturer"
        Me.nManu.IncrementalSearchEnabled = True
        Me.nManu.LeftMargin = 3
        Me.nManu.ParentColumn = Me.tcManufacturer
        '
        'nDXCoilName
        '
        Me.nDXCoilName.DataPropertyName = "DXCoilName"
        Me.nDXCoilName.IncrementalSearchEnabled = True
        Me.nDXCoilName.LeftMargin = 3
        Me.nDXCoilName.ParentColumn = Me.tcDXCoil
        '
        'nSize
        '
        Me.nSize.DataPropertyName = "Size"
        Me.nSize.IncrementalSearchEnabled = True
        Me.nSize.LeftMargin = 3
        Me.nSize.ParentColumn = Me.tcSize
        '
        'Manufacturer
        '
        Me.Manufacturer.Header = "Manufacturer"
        Me.Manufacturer.SortOrder = System.Windows.Forms.SortOrder.None
        Me.Manufacturer.TooltipText = Nothing
        Me.Manufacturer.Width = 100
        '
        'OutdoorUnit
        '
        Me.OutdoorUnit.Header = "Air Source Heat Pump"
        Me.OutdoorUnit.SortOrder = System.Windows.Forms.SortOrder.None
        Me.OutdoorUnit.TooltipText = Nothing
        Me.OutdoorUnit.Width = 100
        '
        'CoolingCapacity
        '
        Me.CoolingCapacity.Header = "Cooling Capacity"
        Me.CoolingCapacity.SortOrder = System.Windows.Forms.SortOrder.None
        Me.CoolingCapacity.TooltipText = Nothing
        Me.CoolingCapacity.Width = 100
        '
        'CoolingInput
        '
        Me.CoolingInput.Header = "Cooling Power Input"
        Me.CoolingInput.SortOrder = System.Windows.Forms.SortOrder.None
        Me.CoolingInput.TooltipText = Nothing
        Me.CoolingInput.Width = 100
        '
        'HeatingCapacity
        '
        Me.HeatingCapacity.Header = "Heating Capacity"
        Me.HeatingCapacity.SortOrder = System.Windows.Forms.SortOrder.None
        Me.HeatingCapacity.TooltipText = Nothing
        Me.HeatingCapacity.Width = 100
        '
        'HeatingInput
        '
        Me.HeatingInput.Header = "Heating Power Input"
        Me.HeatingInput.SortOrder = System.Windows.Forms.SortOrder.None
        Me.HeatingInput.TooltipText = Nothing
        Me.HeatingInput.Width = 100
        '
        'nManufacturerIcon
        '
        Me.nManufacturerIcon.DataPropertyName = "ManufacturerLogo"
        Me.nManufacturerIcon.LeftMargin = 1
        Me.nManufacturerIcon.ParentColumn = Me.Manufacturer
        '
        'nManufacturer
        '
        Me.nManufacturer.DataPropertyName = "Manufacturer"
        Me.nManufacturer.IncrementalSearchEnabled = True
        Me.nManufacturer.LeftMargin = 3
        Me.nManufacturer.ParentColumn = Me.Manufacturer
        '
        'nOutdoorUnit
        '
        Me.nOutdoorUnit.DataPropertyName = "OutdoorUnitName"
        Me.nOutdoorUnit.IncrementalSearchEnabled = True
        Me.nOutdoorUnit.LeftMargin = 3
        Me.nOutdoorUnit.ParentColumn = Me.OutdoorUnit
        '
        'nCoolingCapacity
        '
        Me.nCoolingCapacity.DataPropertyName = "CoolingCapacity"
        Me.nCoolingCapacity.IncrementalSearchEnabled = True
        Me.nCoolingCapacity.LeftMargin = 3
        Me.nCoolingCapacity.ParentColumn = Me.CoolingCapacity
        '
        'nCoolingInput
        '
        Me.nCoolingInput.DataPropertyName = "CoolingInput"
        Me.nCoolingInput.IncrementalSearchEnabled = True
        Me.nCoolingInput.LeftMargin = 3
        Me.nCoolingInput.ParentColumn = Me.CoolingInput
        '
        'nHeatingCapacity
        '
        Me.nHeatingCapacity.DataPropertyName = "HeatingCapacity"
        Me.nHeatingCapacity.IncrementalSearchEnabled = True
        Me.nHeatingCapacity.LeftMargin = 3
        Me.nHeatingCapacity.ParentColumn = Me.HeatingCapacity
        '
        'nHeatingInput
        '
        Me.nHeatingInput.DataPropertyName = "HeatingInput"
        Me.nHeatingInput.IncrementalSearchEnabled = True
        Me.nHeatingInput.LeftMargin = 3
        Me.nHeatingInput.ParentColumn = Me.HeatingInput
        '
        'NodeTextBox1
        '
        Me.NodeTextBox1.DataPropertyName = "Text"
        Me.NodeTextBox1.IncrementalSearchEnabled = True
        Me.NodeTextBox1.LeftMargin = 3
        Me.NodeTextBox1.ParentColumn = Nothing
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(992, 672)
        Me.Controls.Add(Me.wzdImport)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Tas Systems Manufacturer Data Wizard"
        Me.wzdPageDatabasePath.ResumeLayout(False)
        Me.wzdPagePlant.ResumeLayout(False)
        Me.wzdPageAir.ResumeLayout(False)
        Me.wzdPageBoilers.ResumeLayout(False)
        Me.wzdPageExchangers.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NodeTextBox1 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents Manufacturer As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents OutdoorUnit As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents CoolingCapacity As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents CoolingInput As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents HeatingCapacity As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents HeatingInput As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nManufacturer As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nOutdoorUnit As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents txtCoolingCapacity As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents txtCoolingInput As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents txtHeatingCapacity As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents txtHeatingInput As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nCoolingCapacity As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nCoolingInput As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nHeatingCapacity As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nHeatingInput As EDSL.Controls.Tree.NodeControls.NodeTextBox
End Class
