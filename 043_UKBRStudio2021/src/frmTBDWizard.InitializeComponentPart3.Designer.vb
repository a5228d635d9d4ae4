Partial Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBDWizard))
        CType(Me.NodeTextBox9, EDSL.Controls.Tree.NodeControls.BaseTextControl).Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        CType(Me.NodeTextBox10, EDSL.Controls.Tree.NodeControls.BindableControl).DataPropertyName = "AreaCutOff"
        CType(Me.NodeTextBox10, EDSL.Controls.Tree.NodeControls.InteractiveControl).EditEnabled = False
        CType(Me.NodeTextBox10, EDSL.Controls.Tree.NodeControls.BindableControl).IncrementalSearchEnabled = True
        CType(Me.NodeTextBox10, EDSL.Controls.Tree.NodeControls.NodeControl).LeftMargin = 3
        CType(Me.NodeTextBox10, EDSL.Controls.Tree.NodeControls.NodeControl).ParentColumn = Me.TreeColumn10
        CType(Me.NodeTextBox10, EDSL.Controls.Tree.NodeControls.BaseTextControl).Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        CType(Me.NodeTextBox11, EDSL.Controls.Tree.NodeControls.BindableControl).DataPropertyName = "DisplayLightingLampEfficacy"
        CType(Me.NodeTextBox11, EDSL.Controls.Tree.NodeControls.InteractiveControl).EditEnabled = False
        CType(Me.NodeTextBox11, EDSL.Controls.Tree.NodeControls.BindableControl).IncrementalSearchEnabled = True
        CType(Me.NodeTextBox11, EDSL.Controls.Tree.NodeControls.NodeControl).LeftMargin = 3
        CType(Me.NodeTextBox11, EDSL.Controls.Tree.NodeControls.NodeControl).ParentColumn = Me.TreeColumn11
        CType(Me.NodeTextBox11, EDSL.Controls.Tree.NodeControls.BaseTextControl).Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        CType(Me.NodeTextBox12, EDSL.Controls.Tree.NodeControls.BindableControl).DataPropertyName = "DisplayLightingATS"
        CType(Me.NodeTextBox12, EDSL.Controls.Tree.NodeControls.InteractiveControl).EditEnabled = False
        CType(Me.NodeTextBox12, EDSL.Controls.Tree.NodeControls.BindableControl).IncrementalSearchEnabled = True
        CType(Me.NodeTextBox12, EDSL.Controls.Tree.NodeControls.NodeControl).LeftMargin = 3
        CType(Me.NodeTextBox12, EDSL.Controls.Tree.NodeControls.NodeControl).ParentColumn = Me.TreeColumn12
        CType(Me.NodeTextBox12, EDSL.Controls.Tree.NodeControls.BaseTextControl).Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        CType(Me.NodeTextBox15, EDSL.Controls.Tree.NodeControls.BindableControl).DataPropertyName = "GeneralLightingGain"
        CType(Me.NodeTextBox15, EDSL.Controls.Tree.NodeControls.InteractiveControl).EditEnabled = False
        CType(Me.NodeTextBox15, EDSL.Controls.Tree.NodeControls.BindableControl).IncrementalSearchEnabled = True
        CType(Me.NodeTextBox15, EDSL.Controls.Tree.NodeControls.NodeControl).LeftMargin = 3
        CType(Me.NodeTextBox15, EDSL.Controls.Tree.NodeControls.NodeControl).ParentColumn = Me.tcLightingEfficiency
        CType(Me.NodeTextBox15, EDSL.Controls.Tree.NodeControls.BaseTextControl).Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        CType(Me.NodeTextBox17, EDSL.Controls.Tree.NodeControls.BindableControl).DataPropertyName = "DesignIlluminance"
        CType(Me.NodeTextBox17, EDSL.Controls.Tree.NodeControls.InteractiveControl).EditEnabled = False
        CType(Me.NodeTextBox17, EDSL.Controls.Tree.NodeControls.BindableControl).IncrementalSearchEnabled = True
        CType(Me.NodeTextBox17, EDSL.Controls.Tree.NodeControls.NodeControl).LeftMargin = 3
        CType(Me.NodeTextBox17, EDSL.Controls.Tree.NodeControls.NodeControl).ParentColumn = Me.TreeColumn16
        CType(Me.NodeTextBox18, EDSL.Controls.Tree.NodeControls.BindableControl).DataPropertyName = "ConstantIlluminanceControl"
        CType(Me.NodeTextBox18, EDSL.Controls.Tree.NodeControls.InteractiveControl).EditEnabled = False
        CType(Me.NodeTextBox18, EDSL.Controls.Tree.NodeControls.BindableControl).IncrementalSearchEnabled = True
        CType(Me.NodeTextBox18, EDSL.Controls.Tree.NodeControls.NodeControl).LeftMargin = 3
        CType(Me.NodeTextBox18, EDSL.Controls.Tree.NodeControls.NodeControl).ParentColumn = Me.TreeColumn15
        CType(Me.NodeTextBox19, EDSL.Controls.Tree.NodeControls.BindableControl).DataPropertyName = "MaintenanceFactor"
        CType(Me.NodeTextBox19, EDSL.Controls.Tree.NodeControls.InteractiveControl).EditEnabled = False
        CType(Me.NodeTextBox19, EDSL.Controls.Tree.NodeControls.BindableControl).IncrementalSearchEnabled = True
        CType(Me.NodeTextBox19, EDSL.Controls.Tree.NodeControls.NodeControl).LeftMargin = 3
        CType(Me.NodeTextBox19, EDSL.Controls.Tree.NodeControls.NodeControl).ParentColumn = Me.TreeColumn17
        TableLayoutPanel2.SetColumnSpan(Me.toolstripLightingControl, 4)
        Me.toolstripLightingControl.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.cmbZGTFilter, Me.ToolStripSeparator6, Me.tsButtonLightingControlExpand, Me.tsButtonLightingControlCollapse, Me.tsButtonLightingExcelOutput, Me.tsButtonLightingExcelInput})
        Me.toolstripLightingControl.Location = New System.Drawing.Point(0, 0)
        Me.toolstripLightingControl.Margin = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.toolstripLightingControl.Name = "toolstripLightingControl"
        Me.toolstripLightingControl.Size = New System.Drawing.Size(753, 25)
        Me.toolstripLightingControl.TabIndex = 3
        Me.toolstripLightingControl.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripLabel1.Text = "Zone Collection Type Filter"
        '
        'cmbZGTFilter
        '
        Me.cmbZGTFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZGTFilter.Name = "cmbZGTFilter"
        Me.cmbZGTFilter.Size = New System.Drawing.Size(150, 25)
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 25)
        '
        'tsButtonLightingControlExpand
        '
        Me.tsButtonLightingControlExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsButtonLightingControlExpand.Image = CType(resources.GetObject("tsButtonLightingControlExpand.Image"), System.Drawing.Image)
        Me.tsButtonLightingControlExpand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButtonLightingControlExpand.Name = "tsButtonLightingControlExpand"
        Me.tsButtonLightingControlExpand.Size = New System.Drawing.Size(23, 22)
        Me.tsButtonLightingControlExpand.Text = "ToolStripButton2"
        Me.tsButtonLightingControlExpand.ToolTipText = "Expand"
        '
        'tsButtonLightingControlCollapse
        '
        Me.tsButtonLightingControlCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsButtonLightingControlCollapse.Image = CType(resources.GetObject("tsButtonLightingControlCollapse.Image"), System.Drawing.Image)
        Me.tsButtonLightingControlCollapse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButtonLightingControlCollapse.Name = "tsButtonLightingControlCollapse"
        Me.tsButtonLightingControlCollapse.Size = New System.Drawing.Size(23, 22)
        Me.tsButtonLightingControlCollapse.Text = "ToolStripButton1"
        Me.tsButtonLightingControlCollapse.ToolTipText = "Collapse"
        '
        'tsButtonLightingExcelOutput
        '
        Me.tsButtonLightingExcelOutput.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsButtonLightingExcelOutput.Image = CType(resources.GetObject("tsButtonLightingExcelInput.Image"), System.Drawing.Image)
        Me.tsButtonLightingExcelOutput.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButtonLightingExcelOutput.Name = "tsButtonLightingExcelOutput"
        Me.tsButtonLightingExcelOutput.Size = New System.Drawing.Size(23, 22)
        Me.tsButtonLightingExcelOutput.Text = "Export Lighting Data to Excel"
        Me.tsButtonLightingExcelOutput.ToolTipText = "Export Lighting Data to Excel"
        '
        'tsButtonLightingExcelInput
        '
        Me.tsButtonLightingExcelInput.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsButtonLightingExcelInput.Image = CType(resources.GetObject("tsButtonLightingExcelOutput.Image"), System.Drawing.Image)
        Me.tsButtonLightingExcelInput.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsButtonLightingExcelInput.Name = "tsButtonLightingExcelInput"
        Me.tsButtonLightingExcelInput.Size = New System.Drawing.Size(23, 22)
        Me.tsButtonLightingExcelInput.Text = "Import Lighting Data from Excel"
        Me.tsButtonLightingExcelInput.ToolTipText = "Import Lighting Data from Excel"
        '
        'txtLightingFilter
        '
        TableLayoutPanel2.SetColumnSpan(Me.txtLightingFilter, 3)
        Me.txtLightingFilter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLightingFilter.Location = New System.Drawing.Point(148, 28)
        Me.txtLightingFilter.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.txtLightingFilter.Name = "txtLightingFilter"
        Me.txtLightingFilter.Size = New System.Drawing.Size(605, 20)
        Me.txtLightingFilter.TabIndex = 4
        '
        'lblLightingFilter
        '
        Me.lblLightingFilter.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblLightingFilter.AutoSize = True
        Me.lblLightingFilter.Location = New System.Drawing.Point(3, 31)
        Me.lblLightingFilter.Name = "lblLightingFilter"
        Me.lblLightingFilter.Size = New System.Drawing.Size(139, 13)
        Me.lblLightingFilter.TabIndex = 5
        Me.lblLightingFilter.Text = "Filter Zones By Zone Name:"
        '
        'WizardPageBase9
        '
        Me.WizardPageBase9.Controls.Add(Me.tlpHVACSetup)
        Me.WizardPageBase9.Description = "Manage HVAC Setup options and select a model to be active."
        Me.WizardPageBase9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase9.Index = 8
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
        CType(Me.nodActive, EDSL.Controls.Tree.NodeControls.BindableControl).DataPropertyName = "Image"
        CType(Me.nodActive, EDSL.Controls.Tree.NodeControls.NodeControl).LeftMargin = 1
        CType(Me.nodActive, EDSL.Controls.Tree.NodeControls.NodeControl).ParentColumn = Me.tcHVACName
        '
        'nodHVACName
        '
        CType(Me.nodHVACName, EDSL.Controls.Tree.NodeControls.BindableControl).DataPropertyName = "Name"
        CType(Me.nodHVACName, EDSL.Controls.Tree.NodeControls.EditableControl).EditOnClick = True
        CType(Me.nodHVACName, EDSL.Controls.Tree.NodeControls.BindableControl).IncrementalSearchEnabled = True
        CType(Me.nodHVACName, EDSL.Controls.Tree.NodeControls.NodeControl).LeftMargin = 3
        CType(Me.nodHVACName, EDSL.Controls.Tree.NodeControls.NodeControl).ParentColumn = Me.tcHVACName
        CType(Me.nodHVACName, EDSL.Controls.Tree.NodeControls.BaseTextControl).Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodHVACCount
        '
        CType(Me.nodHVACCount, EDSL.Controls.Tree.NodeControls.BindableControl).DataPropertyName = "Number"
        CType(Me.nodHVACCount, EDSL.Controls.Tree.NodeControls.InteractiveControl).EditEnabled = False
        CType(Me.nodHVACCount, EDSL.Controls.Tree.NodeControls.BindableControl).IncrementalSearchEnabled = True
        CType(Me.nodHVACCount, EDSL.Controls.Tree.NodeControls.NodeControl).LeftMargin = 3
        CType(Me.nodHVACCount, EDSL.Controls.Tree.NodeControls.NodeControl).ParentColumn = Me.tcHVACSys
        '
        'nodHVACDesc
        '
        CType(Me.nodHVACDesc, EDSL.Controls.Tree.NodeControls.BindableControl).DataPropertyName = "Description"
        CType(Me.nodHVACDesc, EDSL.Controls.Tree.NodeControls.EditableControl).EditOnClick = True
        CType(Me.nodHVACDesc, EDSL.Controls.Tree.NodeControls.BindableControl).IncrementalSearchEnabled = True
        CType(Me.nodHVACDesc, EDSL.Controls.Tree.NodeControls.NodeControl).LeftMargin = 3
        CType(Me.nodHVACDesc, EDSL.Controls.Tree.NodeControls.NodeControl).ParentColumn = Me.tcHVACDesc
        CType(Me.nodHVACDesc, EDSL.Controls.Tree.NodeControls.BaseTextControl).Trimming = System.Drawing.StringTrimming.EllipsisCharacter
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
        Me.WizardPageBase10.Index = 9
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
        Me.TabGeneral.Controls.Add(Me.TableLayoutPanel7)
        Me.TabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.TabGeneral.Name = "TabGeneral"
        Me.TabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.TabGeneral.Size = New System.Drawing.Size(755, 543)
        Me.TabGeneral.TabIndex = 8
        Me.TabGeneral.Text = "General"
        Me.TabGeneral.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 3
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.cmbTransactionType, 1, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.lblSTER2002, 0, 10)
        Me.TableLayoutPanel7.Controls.Add(Me.lblEnglandEPCRating, 0, 9)
        Me.TableLayoutPanel7.Controls.Add(Me.Label32, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.GroupBoxS63ActionPlan, 2, 0)
        Me.TableLayoutPanel7.SetRowSpan(Me.GroupBoxS63ActionPlan, 8)
        Me.TableLayoutPanel7.Controls.Add(Me.lblPotentialCO2, 0, 8)
        Me.TableLayoutPanel7.Controls.Add(Me.cmbLanguage, 1, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.txtSTER2002, 1, 10)
        Me.TableLayoutPanel7.Controls.Add(Me.Label36, 0, 7)
        Me.TableLayoutPanel7.Controls.Add(Me.Label38, 0, 6)
        Me.TableLayoutPanel7.Controls.Add(Me.tlpENGEPC, 1, 9)
        Me.TableLayoutPanel7.Controls.Add(Me.Label37, 0, 5)
        Me.TableLayoutPanel7.Controls.Add(Me.txtPotentialCO2, 1, 8)
        Me.TableLayoutPanel7.Controls.Add(Me.Label31, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.Label35, 0, 4)
        Me.TableLayoutPanel7.Controls.Add(Me.cmbMainHeatingFuel, 1, 2)
        Me.TableLayoutPanel7.Controls.Add(Me.Label34, 0, 3)
        Me.TableLayoutPanel7.Controls.Add(Me.cmbBuildingEnvironment, 1, 3)
        Me.TableLayoutPanel7.Controls.Add(Me.Label33, 0, 2)
        Me.TableLayoutPanel7.Controls.Add(Me.cmbContextType, 1, 4)
        Me.TableLayoutPanel7.Controls.Add(Me.cmbNOSLevel, 1, 7)
        Me.TableLayoutPanel7.Controls.Add(Me.cmbIndexType, 1, 6)
        Me.TableLayoutPanel7.Controls.Add(Me.dtpInspectionDate, 1, 5)
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(30, 13)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 11
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 11.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(650, 484)
        Me.TableLayoutPanel7.TabIndex = 24
        '
        'tlpENGEPC
        '
        Me.tlpENGEPC.ColumnCount = 2
        Me.tlpENGEPC.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.tlpENGEPC.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpENGEPC.Controls.Add(Me.cbEnglandEPCRating, 0, 0)
        Me.tlpENGEPC.Controls.Add(Me.txtEnglandEPCRating, 1, 0)
        Me.tlpENGEPC.Location = New System.Drawing.Point(3, 3)
        Me.tlpENGEPC.Name = "tlpENGEPC"
        Me.tlpENGEPC.RowCount = 1
        Me.tlpENGEPC.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpENGEPC.Size = New System.Drawing.Size(234, 40)
        Me.tlpENGEPC.TabIndex = 0
        '
        'cmbTransactionType
        '
        Me.cmbTransactionType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbTransactionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransactionType.FormattingEnabled = True
        Me.cmbTransactionType.Location = New System.Drawing.Point(130, 9)
        Me.cmbTransactionType.Name = "cmbTransactionType"
        Me.cmbTransactionType.Size = New System.Drawing.Size(234, 21)
        Me.cmbTransactionType.TabIndex = 2
        '
        'lblSTER2002
        '
        Me.lblSTER2002.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblSTER2002.AutoSize = True
        Me.lblSTER2002.Location = New System.Drawing.Point(15, 437)
        Me.lblSTER2002.Name = "lblSTER2002"
        Me.lblSTER2002.Size = New System.Drawing.Size(109, 39)
        Me.lblSTER2002.TabIndex = 18
        Me.lblSTER2002.Text = "2002 Scottish Target " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CO" & Global.Microsoft.VisualBasic.ChrW(178) & " emissions rate " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(kg/m" & Global.Microsoft.VisualBasic.ChrW(178) & ".year)"
        '
        'lblEnglandEPCRating
        '
        Me.lblEnglandEPCRating.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblEnglandEPCRating.AutoSize = True
        Me.lblEnglandEPCRating.Location = New System.Drawing.Point(5, 403)
        Me.lblEnglandEPCRating.Name = "lblEnglandEPCRating"
        Me.lblEnglandEPCRating.Size = New System.Drawing.Size(119, 13)
        Me.lblEnglandEPCRating.TabIndex = 23
        Me.lblEnglandEPCRating.Text = "EPC Rating for England"
        '
        'Label32
        '
        Me.Label32.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(34, 13)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(90, 13)
        Me.Label32.TabIndex = 1
        Me.Label32.Text = "Transaction Type"
        '
        'GroupBoxS63ActionPlan
        '
        Me.GroupBoxS63ActionPlan.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.GroupBoxS63ActionPlan.AutoSize = False
        Me.GroupBoxS63ActionPlan.Location = New System.Drawing.Point(34, 13)
        Me.GroupBoxS63ActionPlan.Name = "GroupBoxS63ActionPlan"
        Me.GroupBoxS63ActionPlan.Size = New System.Drawing.Size(250, 450)
        Me.GroupBoxS63ActionPlan.TabIndex = 1
        Me.GroupBoxS63ActionPlan.Text = "Section 63 Action Plan"
        Me.GroupBoxS63ActionPlan.Controls.Add(Me.CBS63APheatingcontrols)
        Me.GroupBoxS63ActionPlan.Controls.Add(Me.CBS63APtankinsulation)
        Me.GroupBoxS63ActionPlan.Controls.Add(Me.CBS63APloftaccess)
        Me.GroupBoxS63ActionPlan.Controls.Add(Me.CBS63APoldboiler)
        Me.GroupBoxS63ActionPlan.Controls.Add(Me.TBS63energy)
        Me.GroupBoxS63ActionPlan.Controls.Add(Me.TBS63carbon)
        Me.GroupBoxS63ActionPlan.Controls.Add(Me.LabelS63_1)
        Me.GroupBoxS63ActionPlan.Controls.Add(Me.LabelS63_2)
        Me.GroupBoxS63ActionPlan.Controls.Add(Me.LabelS63_3)
        '
        'CBS63APheatingcontrols
        '
        Me.CBS63APheatingcontrols.AutoSize = True
        Me.CBS63APheatingcontrols.Location = New System.Drawing.Point(5, 30)
        Me.CBS63APheatingcontrols.Name = "CBS63APheatingcontrols"
        Me.CBS63APheatingcontrols.Size = New System.Drawing.Size(200, 25)
        Me.CBS63APheatingcontrols.TabIndex = 1
        Me.CBS63APheatingcontrols.Text = "Incomplete Heating Controls"
        '
        'CBS63APtankinsulation
        '
        Me.CBS63APtankinsulation.AutoSize = True
        Me.CBS63APtankinsulation.Location = New System.Drawing.Point(5, 60)
        Me.CBS63APtankinsulation.Name = "CBS63APtankinsulation"
        Me.CBS63APtankinsulation.Size = New System.Drawing.Size(200, 25)
        Me.CBS63APtankinsulation.TabIndex = 1
        Me.CBS63APtankinsulation.Text = "Water Tank Insulation Required"
        '
        'CBS63APloftaccess
        '
        Me.CBS63APloftaccess.AutoSize = True
        Me.CBS63APloftaccess.Location = New System.Drawing.Point(5, 90)
        Me.CBS63APloftaccess.Name = "CBS63APloftaccess"
        Me.CBS63APloftaccess.Size = New System.Drawing.Size(200, 25)
        Me.CBS63APloftaccess.TabIndex = 1
        Me.CBS63APloftaccess.Text = "Pitched Roof Space is Accessible"
        '
        'CBS63APoldboiler
        '
        Me.CBS63APoldboiler.AutoSize = True
        Me.CBS63APoldboiler.Location = New System.Drawing.Point(5, 120)
        Me.CBS63APoldboiler.Name = "CBS63APoldboiler"
        Me.CBS63APoldboiler.Size = New System.Drawing.Size(200, 25)
        Me.CBS63APoldboiler.TabIndex = 1
        Me.CBS63APoldboiler.Text = "Boiler Over 15 Years Old"
        '
        'LabelS63_1
        '
        Me.LabelS63_1.AutoSize = True
        Me.LabelS63_1.Location = New System.Drawing.Point(5, 170)
        Me.LabelS63_1.Name = "LabelS63_1"
        Me.LabelS63_1.Size = New System.Drawing.Size(200, 25)
        Me.LabelS63_1.TabIndex = 1
        Me.LabelS63_1.Text = "Prescriptive Building Results:"
        '
        'LabelS63_2
        '
        Me.LabelS63_2.AutoSize = True
        Me.LabelS63_2.Location = New System.Drawing.Point(70, 200)
        Me.LabelS63_2.Name = "LabelS63_2"
        Me.LabelS63_2.Size = New System.Drawing.Size(200, 25)
        Me.LabelS63_2.TabIndex = 1
        Me.LabelS63_2.Text = "Energy Consumption kWh/m2.year"
        '
        'LabelS63_3
        '
        Me.LabelS63_3.AutoSize = True
        Me.LabelS63_3.Location = New System.Drawing.Point(70, 240)
        Me.LabelS63_3.Name = "LabelS63_3"
        Me.LabelS63_3.Size = New System.Drawing.Size(200, 25)
        Me.LabelS63_3.TabIndex = 1
        Me.LabelS63_3.Text = "Carbon Emissions kgCO2/m2.year"
        '
        'TBS63energy
        '
        Me.TBS63energy.AutoSize = True
        Me.TBS63energy.Location = New System.Drawing.Point(5, 200)
        Me.TBS63energy.Name = "TBS63energy"
        Me.TBS63energy.Size = New System.Drawing.Size(50, 30)
        Me.TBS63energy.TabIndex = 1
        Me.TBS63energy.Text = "0"
        '
        'TBS63carbon
        '
        Me.TBS63carbon.AutoSize = True
        Me.TBS63carbon.Location = New System.Drawing.Point(5, 240)
        Me.TBS63carbon.Name = "TBS63carbon"
        Me.TBS63carbon.Size = New System.Drawing.Size(50, 30)
        Me.TBS63carbon.TabIndex = 1
        Me.TBS63carbon.Text = "0"
        '
        'lblPotentialCO2
        '
        Me.lblPotentialCO2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblPotentialCO2.AutoSize = True
        Me.lblPotentialCO2.Location = New System.Drawing.Point(3, 352)
        Me.lblPotentialCO2.Name = "lblPotentialCO2"
        Me.lblPotentialCO2.Size = New System.Drawing.Size(121, 26)
        Me.lblPotentialCO2.TabIndex = 22
        Me.lblPotentialCO2.Text = "Potential CO2 Emissions" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Rate (kg/m" & Global.Microsoft.VisualBasic.ChrW(178) & ".year)"
        '
        'cmbLanguage
        '
        Me.cmbLanguage.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.FormattingEnabled = True
        Me.cmbLanguage.Location = New System.Drawing.Point(130, 49)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.Size = New System.Drawing.Size(234, 21)
        Me.cmbLanguage.TabIndex = 4
        '
        'txtSTER2002
        '
        Me.txtSTER2002.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtSTER2002.Location = New System.Drawing.Point(130, 447)
        Me.txtSTER2002.Name = "txtSTER2002"
        Me.txtSTER2002.Size = New System.Drawing.Size(234, 20)
        Me.txtSTER2002.TabIndex = 19
        '
        'Label36
        '
        Me.Label36.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(13, 308)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(111, 13)
        Me.Label36.TabIndex = 11
        Me.Label36.Text = "NOS Level of Building"
        Me.Label36.Visible = False
        '
        'Label38
        '
        Me.Label38.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(64, 258)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(60, 13)
        Me.Label38.TabIndex = 15
        Me.Label38.Text = "Index Type"
        '
        'txtEnglandEPCRating
        '
        Me.txtEnglandEPCRating.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtEnglandEPCRating.Location = New System.Drawing.Point(130, 400)
        Me.txtEnglandEPCRating.Name = "txtEnglandEPCRating"
        Me.txtEnglandEPCRating.Size = New System.Drawing.Size(200, 20)
        Me.txtEnglandEPCRating.TabIndex = 20
        '
        'cbEnglandEPCRating
        '
        Me.cbEnglandEPCRating.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbEnglandEPCRating.Location = New System.Drawing.Point(130, 400)
        Me.cbEnglandEPCRating.Name = "cbEnglandEPCRating"
        Me.cbEnglandEPCRating.Size = New System.Drawing.Size(34, 20)
        Me.cbEnglandEPCRating.TabIndex = 0
        Me.cbEnglandEPCRating.Text = ""
        '
        'Label37
        '
        Me.Label37.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(42, 213)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(82, 13)
        Me.Label37.TabIndex = 13
        Me.Label37.Text = "Inspection Date"
        '
        'txtPotentialCO2
        '
        Me.txtPotentialCO2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtPotentialCO2.Location = New System.Drawing.Point(130, 355)
        Me.txtPotentialCO2.Name = "txtPotentialCO2"
        Me.txtPotentialCO2.Size = New System.Drawing.Size(234, 20)
        Me.txtPotentialCO2.TabIndex = 21
        '
        'Label31
        '
        Me.Label31.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(69, 53)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(55, 13)
        Me.Label31.TabIndex = 3
        Me.Label31.Text = "Language"
        '
        'Label35
        '
        Me.Label35.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(54, 173)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(70, 13)
        Me.Label35.TabIndex = 9
        Me.Label35.Text = "Context Type"
        '
        'cmbMainHeatingFuel
        '
        Me.cmbMainHeatingFuel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbMainHeatingFuel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMainHeatingFuel.FormattingEnabled = True
        Me.cmbMainHeatingFuel.Location = New System.Drawing.Point(130, 89)
        Me.cmbMainHeatingFuel.Name = "cmbMainHeatingFuel"
        Me.cmbMainHeatingFuel.Size = New System.Drawing.Size(234, 21)
        Me.cmbMainHeatingFuel.TabIndex = 6
        '
        'Label34
        '
        Me.Label34.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(18, 133)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(106, 13)
        Me.Label34.TabIndex = 7
        Me.Label34.Text = "Building Environment"
        '
        'cmbBuildingEnvironment
        '
        Me.cmbBuildingEnvironment.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbBuildingEnvironment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBuildingEnvironment.FormattingEnabled = True
        Me.cmbBuildingEnvironment.Location = New System.Drawing.Point(130, 129)
        Me.cmbBuildingEnvironment.Name = "cmbBuildingEnvironment"
        Me.cmbBuildingEnvironment.Size = New System.Drawing.Size(234, 21)
        Me.cmbBuildingEnvironment.TabIndex = 8
        '
        'Label33
        '
        Me.Label33.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(4, 93)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(120, 13)
        Me.Label33.TabIndex = 5
        Me.Label33.Text = "Main Heating Fuel Type"
        '
        'cmbContextType
        '
        Me.cmbContextType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbContextType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbContextType.FormattingEnabled = True
        Me.cmbContextType.Location = New System.Drawing.Point(130, 169)
        Me.cmbContextType.Name = "cmbContextType"
        Me.cmbContextType.Size = New System.Drawing.Size(234, 21)
        Me.cmbContextType.TabIndex = 10
        '
        'cmbNOSLevel
        '
        Me.cmbNOSLevel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbNOSLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNOSLevel.Enabled = False
        Me.cmbNOSLevel.FormattingEnabled = True
        Me.cmbNOSLevel.Location = New System.Drawing.Point(130, 304)
        Me.cmbNOSLevel.Name = "cmbNOSLevel"
        Me.cmbNOSLevel.Size = New System.Drawing.Size(234, 21)
        Me.cmbNOSLevel.TabIndex = 12
        Me.cmbNOSLevel.Visible = False
        '
        'cmbIndexType
        '
        Me.cmbIndexType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbIndexType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndexType.FormattingEnabled = True
        Me.cmbIndexType.Location = New System.Drawing.Point(130, 254)
        Me.cmbIndexType.Name = "cmbIndexType"
        Me.cmbIndexType.Size = New System.Drawing.Size(234, 21)
        Me.cmbIndexType.TabIndex = 16
        '
        'dtpInspectionDate
        '
        Me.dtpInspectionDate.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.dtpInspectionDate.Location = New System.Drawing.Point(130, 210)
        Me.dtpInspectionDate.Name = "dtpInspectionDate"
        Me.dtpInspectionDate.Size = New System.Drawing.Size(234, 20)
        Me.dtpInspectionDate.TabIndex = 14
        '
        'TabProjDetails
        '
        Me.TabProjDetails.AutoScroll = True
        Me.TabProjDetails.Controls.Add(Me.tlpProjectDetails)
        Me.TabProjDetails.Location = New System.Drawing.Point(4, 22)
        Me.TabProjDetails.Margin = New System.Windows.Forms.Padding(0)
        Me.TabProjDetails.Name = "TabProjDetails"
        Me.TabProjDetails.Size = New System.Drawing.Size(755, 543)
        Me.TabProjDetails.TabIndex = 5
        Me.TabProjDetails.Text = "Project Details"
        Me.TabProjDetails.UseVisualStyleBackColor = True
        '
        'tlpProjectDetails
        '
        Me.tlpProjectDetails.AutoScroll = True
        Me.tlpProjectDetails.ColumnCount = 2
        Me.tlpProjectDetails.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpProjectDetails.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpProjectDetails.Controls.Add(Me.txtProjName, 1, 0)
        Me.tlpProjectDetails.Controls.Add(Me.Label14, 0, 2)
        Me.tlpProjectDetails.Controls.Add(Me.lblPropertyRef, 0, 1)
        Me.tlpProjectDetails.Controls.Add(Me.chkLENI, 1, 17)
        Me.tlpProjectDetails.Controls.Add(Me.Label17, 0, 6)
        Me.tlpProjectDetails.Controls.Add(Me.Label9, 0, 0)
        Me.tlpProjectDetails.Controls.Add(Me.Label18, 0, 7)
        Me.tlpProjectDetails.Controls.Add(Me.Label13, 0, 10)
        Me.tlpProjectDetails.Controls.Add(Me.txtPropertyRef, 1, 1)
        Me.tlpProjectDetails.Controls.Add(Me.chkAlt6, 1, 16)
        Me.tlpProjectDetails.Controls.Add(Me.chkAlt5, 1, 15)
        Me.tlpProjectDetails.Controls.Add(Me.txtAddress1, 1, 3)
        Me.tlpProjectDetails.Controls.Add(Me.chkAlt4, 1, 14)
        Me.tlpProjectDetails.Controls.Add(Me.txtAddress2, 1, 4)
        Me.tlpProjectDetails.Controls.Add(Me.chkAlt3, 1, 13)
        Me.tlpProjectDetails.Controls.Add(Me.txtAddress3, 1, 5)
        Me.tlpProjectDetails.Controls.Add(Me.chkAlt2, 1, 12)
        Me.tlpProjectDetails.Controls.Add(Me.txtProjCity, 1, 6)
        Me.tlpProjectDetails.Controls.Add(Me.chkAlt1, 1, 11)
        Me.tlpProjectDetails.Controls.Add(Me.txtProjPostcode, 1, 7)
        Me.tlpProjectDetails.Controls.Add(Me.cmbProjBuildType, 1, 8)
        Me.tlpProjectDetails.Controls.Add(Me.cmbProjBuildStage, 1, 9)
        Me.tlpProjectDetails.Controls.Add(Me.cmbProjBuildCat, 1, 10)
        Me.tlpProjectDetails.Controls.Add(Me.txtAddress0, 1, 2)
        Me.tlpProjectDetails.Controls.Add(Me.Label5, 0, 18)
        Me.tlpProjectDetails.Controls.Add(Me.Label7, 0, 19)
        Me.tlpProjectDetails.Controls.Add(Me.txtAncillaryFan, 1, 18)
        Me.tlpProjectDetails.Controls.Add(Me.txtAncillaryPump, 1, 19)
        Me.tlpProjectDetails.Controls.Add(Me.Label1, 0, 9)
        Me.tlpProjectDetails.Controls.Add(Me.Label19, 0, 8)
        Me.tlpProjectDetails.Location = New System.Drawing.Point(18, 18)
        Me.tlpProjectDetails.Name = "tlpProjectDetails"
        Me.tlpProjectDetails.RowCount = 21
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpProjectDetails.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpProjectDetails.Size = New System.Drawing.Size(698, 523)
        Me.tlpProjectDetails.TabIndex = 30
        '
        'txtProjName
        '
        Me.txtProjName.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtProjName.Location = New System.Drawing.Point(185, 3)
        Me.txtProjName.Name = "txtProjName"
        Me.txtProjName.Size = New System.Drawing.Size(326, 20)
        Me.txtProjName.TabIndex = 2
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(94, 58)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(85, 13)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "Building Address"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPropertyRef
        '
        Me.lblPropertyRef.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblPropertyRef.AutoSize = True
        Me.lblPropertyRef.Location = New System.Drawing.Point(80, 32)
        Me.lblPropertyRef.Name = "lblPropertyRef"
        Me.lblPropertyRef.Size = New System.Drawing.Size(99, 13)
        Me.lblPropertyRef.TabIndex = 3
        Me.lblPropertyRef.Text = "Property Reference"
        Me.lblPropertyRef.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkLENI
        '
        Me.chkLENI.AutoSize = True
        Me.chkLENI.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkLENI.Location = New System.Drawing.Point(185, 443)
        Me.chkLENI.Name = "chkLENI"
        Me.chkLENI.Size = New System.Drawing.Size(510, 17)
        Me.chkLENI.TabIndex = 29
        Me.chkLENI.Text = "Has a calculation following the LENI method been carried out as an alternative to " &
    "the lighting efficacy standards?"
        Me.chkLENI.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(155, 162)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(24, 13)
        Me.Label17.TabIndex = 9
        Me.Label17.Text = "City"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(108, 6)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(71, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Project Name"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(127, 188)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(52, 13)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "Postcode"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(90, 269)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(89, 13)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "Building Category"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPropertyRef
        '
        Me.txtPropertyRef.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtPropertyRef.Location = New System.Drawing.Point(185, 29)
        Me.txtPropertyRef.MaxLength = 24
        Me.txtPropertyRef.Name = "txtPropertyRef"
        Me.txtPropertyRef.Size = New System.Drawing.Size(326, 20)
        Me.txtPropertyRef.TabIndex = 4
        '
        'chkAlt6
        '
        Me.chkAlt6.AutoSize = True
        Me.chkAlt6.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkAlt6.Location = New System.Drawing.Point(185, 420)
        Me.chkAlt6.Name = "chkAlt6"
        Me.chkAlt6.Size = New System.Drawing.Size(281, 17)
        Me.chkAlt6.TabIndex = 28
        Me.chkAlt6.Text = "Are heat pumps used in the proposed design solution?"
        Me.chkAlt6.UseVisualStyleBackColor = True
        '
        'chkAlt5
        '
        Me.chkAlt5.AutoSize = True
        Me.chkAlt5.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkAlt5.Location = New System.Drawing.Point(185, 397)
        Me.chkAlt5.Name = "chkAlt5"
        Me.chkAlt5.Size = New System.Drawing.Size(325, 17)
        Me.chkAlt5.TabIndex = 27
        Me.chkAlt5.Text = "Is district heating/cooling used in the proposed design solution?"
        Me.chkAlt5.UseVisualStyleBackColor = True
        '
        'txtAddress1
        '
        Me.txtAddress1.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtAddress1.Location = New System.Drawing.Point(185, 81)
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.Size = New System.Drawing.Size(326, 20)
        Me.txtAddress1.TabIndex = 7
        '
        'chkAlt4
        '
        Me.chkAlt4.AutoSize = True
        Me.chkAlt4.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkAlt4.Location = New System.Drawing.Point(185, 374)
        Me.chkAlt4.Name = "chkAlt4"
        Me.chkAlt4.Size = New System.Drawing.Size(240, 17)
        Me.chkAlt4.TabIndex = 26
        Me.chkAlt4.Text = "Is CHP used in the proposed design solution?"
        Me.chkAlt4.UseVisualStyleBackColor = True
        '
        'txtAddress2
        '
        Me.txtAddress2.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtAddress2.Location = New System.Drawing.Point(185, 107)
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.Size = New System.Drawing.Size(326, 20)
        Me.txtAddress2.TabIndex = 8
        '
        'chkAlt3
        '
        Me.chkAlt3.AutoSize = True
        Me.chkAlt3.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkAlt3.Location = New System.Drawing.Point(185, 351)
        Me.chkAlt3.Name = "chkAlt3"
        Me.chkAlt3.Size = New System.Drawing.Size(350, 17)
        Me.chkAlt3.TabIndex = 25
        Me.chkAlt3.Text = "Are renewable energy systems used in the proposed design solution?"
        Me.chkAlt3.UseVisualStyleBackColor = True
        '
        'txtAddress3
        '
        Me.txtAddress3.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtAddress3.Location = New System.Drawing.Point(185, 133)
        Me.txtAddress3.Name = "txtAddress3"
        Me.txtAddress3.Size = New System.Drawing.Size(326, 20)
        Me.txtAddress3.TabIndex = 9
        '
        'chkAlt2
        '
        Me.chkAlt2.AutoSize = True
        Me.chkAlt2.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkAlt2.Location = New System.Drawing.Point(185, 328)
        Me.chkAlt2.Name = "chkAlt2"
        Me.chkAlt2.Size = New System.Drawing.Size(348, 17)
        Me.chkAlt2.TabIndex = 24
        Me.chkAlt2.Text = "Is evidence of such a feasibility assessment available for inspection?"
        Me.chkAlt2.UseVisualStyleBackColor = True
        '
        'txtProjCity
        '
        Me.txtProjCity.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtProjCity.Location = New System.Drawing.Point(185, 159)
        Me.txtProjCity.Name = "txtProjCity"
        Me.txtProjCity.Size = New System.Drawing.Size(149, 20)
        Me.txtProjCity.TabIndex = 10
        '
        'chkAlt1
        '
        Me.chkAlt1.AutoSize = True
        Me.chkAlt1.Dock = System.Windows.Forms.DockStyle.Left
        Me.chkAlt1.Location = New System.Drawing.Point(185, 292)
        Me.chkAlt1.Name = "chkAlt1"
        Me.chkAlt1.Size = New System.Drawing.Size(510, 30)
        Me.chkAlt1.TabIndex = 23
        Me.chkAlt1.Text = resources.GetString("chkAlt1.Text")
        Me.chkAlt1.UseVisualStyleBackColor = True
        '
        'txtProjPostcode
        '
        Me.txtProjPostcode.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtProjPostcode.Location = New System.Drawing.Point(185, 185)
        Me.txtProjPostcode.Name = "txtProjPostcode"
        Me.txtProjPostcode.Size = New System.Drawing.Size(149, 20)
        Me.txtProjPostcode.TabIndex = 12
        '
        'cmbProjBuildType
        '
        Me.cmbProjBuildType.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmbProjBuildType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProjBuildType.FormattingEnabled = True
        Me.cmbProjBuildType.Location = New System.Drawing.Point(185, 211)
        Me.cmbProjBuildType.Name = "cmbProjBuildType"
        Me.cmbProjBuildType.Size = New System.Drawing.Size(326, 21)
        Me.cmbProjBuildType.TabIndex = 14
        '
        'cmbProjBuildStage
        '
        Me.cmbProjBuildStage.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmbProjBuildStage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProjBuildStage.FormattingEnabled = True
        Me.cmbProjBuildStage.Location = New System.Drawing.Point(185, 238)
        Me.cmbProjBuildStage.Name = "cmbProjBuildStage"
        Me.cmbProjBuildStage.Size = New System.Drawing.Size(149, 21)
        Me.cmbProjBuildStage.TabIndex = 16
        '
        'cmbProjBuildCat
        '
        Me.cmbProjBuildCat.Dock = System.Windows.Forms.DockStyle.Left
        Me.cmbProjBuildCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProjBuildCat.FormattingEnabled = True
        Me.cmbProjBuildCat.Location = New System.Drawing.Point(185, 265)
        Me.cmbProjBuildCat.Name = "cmbProjBuildCat"
        Me.cmbProjBuildCat.Size = New System.Drawing.Size(326, 21)
        Me.cmbProjBuildCat.TabIndex = 18
        '
        'txtAddress0
        '
        Me.txtAddress0.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtAddress0.Location = New System.Drawing.Point(185, 55)
        Me.txtAddress0.Name = "txtAddress0"
        Me.txtAddress0.Size = New System.Drawing.Size(326, 20)
        Me.txtAddress0.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 469)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(167, 13)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "Ancillary Fan Load (kWh/m²/year)"
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 495)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(176, 13)
        Me.Label7.TabIndex = 30
        Me.Label7.Text = "Ancillary Pump Load (kWh/m²/year)"
        '
        'txtAncillaryFan
        '
        Me.txtAncillaryFan.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtAncillaryFan.Location = New System.Drawing.Point(185, 466)
        Me.txtAncillaryFan.Name = "txtAncillaryFan"
        Me.txtAncillaryFan.Size = New System.Drawing.Size(100, 20)
        Me.txtAncillaryFan.TabIndex = 31
        '
        'txtAncillaryPump
        '
        Me.txtAncillaryPump.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtAncillaryPump.Location = New System.Drawing.Point(185, 492)
        Me.txtAncillaryPump.Name = "txtAncillaryPump"
        Me.txtAncillaryPump.Size = New System.Drawing.Size(100, 20)
        Me.txtAncillaryPump.TabIndex = 31
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(104, 242)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Building Stage"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label19
        '
        Me.Label19.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(108, 215)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(71, 13)
        Me.Label19.TabIndex = 13
        Me.Label19.Text = "Building Type"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabCertDetails
        '
        Me.TabCertDetails.Controls.Add(Me.TableLayoutPanel9)
        Me.TabCertDetails.Controls.Add(Me.btnSaveCertifierDetails)
        Me.TabCertDetails.Controls.Add(Me.btnLoadCertifierDetails)
        Me.TabCertDetails.Location = New System.Drawing.Point(4, 22)
        Me.TabCertDetails.Name = "TabCertDetails"
    End Sub

End Class
