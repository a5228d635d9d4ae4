Partial Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBDWizard))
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
        Me.cmbCountry.Location = New System.Drawing.Point(251, 70)
        Me.cmbCountry.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.cmbCountry.Name = "cmbCountry"
        Me.cmbCountry.Size = New System.Drawing.Size(289, 21)
        Me.cmbCountry.TabIndex = 17
        '
        'txtNCMVersion
        '
        Me.txtNCMVersion.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtNCMVersion.Location = New System.Drawing.Point(251, 37)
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
        Me.lblModularADL2T3.Location = New System.Drawing.Point(140, 382)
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
        Me.lblModularYears.Location = New System.Drawing.Point(139, 348)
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
        Me.Label30.Location = New System.Drawing.Point(127, 284)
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
        Me.Label3.Location = New System.Drawing.Point(202, 74)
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
        Me.Label2.Location = New System.Drawing.Point(176, 40)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 3, 3, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "NCM Version"
        '
        'chkNatVentNoAperture
        '
        Me.chkNatVentNoAperture.AutoSize = True
        Me.TableLayoutPanel4.SetColumnSpan(Me.chkNatVentNoAperture, 2)
        Me.chkNatVentNoAperture.Location = New System.Drawing.Point(251, 154)
        Me.chkNatVentNoAperture.Name = "chkNatVentNoAperture"
        Me.chkNatVentNoAperture.Size = New System.Drawing.Size(356, 17)
        Me.chkNatVentNoAperture.TabIndex = 27
        Me.chkNatVentNoAperture.Text = "Model natural ventilation with 5 ACH ventilation function as in Notional"
        Me.chkNatVentNoAperture.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel4.SetColumnSpan(Me.GroupBox1, 3)
        Me.GroupBox1.Controls.Add(Me.lblNumStoreys)
        Me.GroupBox1.Controls.Add(Me.txtNumStoreys)
        Me.GroupBox1.Controls.Add(Me.rbFoundationSpecify)
        Me.GroupBox1.Controls.Add(Me.rbFoundationCalculate)
        Me.GroupBox1.Controls.Add(Me.lblFoundationArea)
        Me.GroupBox1.Controls.Add(Me.txtFoundationArea)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 412)
        Me.GroupBox1.Name = "GroupBox1"
        Me.TableLayoutPanel4.SetRowSpan(Me.GroupBox1, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(757, 93)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Foundation Area"
        '
        'lblNumStoreys
        '
        Me.lblNumStoreys.AutoSize = True
        Me.lblNumStoreys.Location = New System.Drawing.Point(26, 58)
        Me.lblNumStoreys.Name = "lblNumStoreys"
        Me.lblNumStoreys.Size = New System.Drawing.Size(92, 13)
        Me.lblNumStoreys.TabIndex = 29
        Me.lblNumStoreys.Text = "Number of storeys"
        '
        'txtNumStoreys
        '
        Me.txtNumStoreys.BackColor = System.Drawing.SystemColors.Window
        Me.txtNumStoreys.Location = New System.Drawing.Point(124, 55)
        Me.txtNumStoreys.Name = "txtNumStoreys"
        Me.txtNumStoreys.Size = New System.Drawing.Size(94, 20)
        Me.txtNumStoreys.TabIndex = 30
        '
        'rbFoundationSpecify
        '
        Me.rbFoundationSpecify.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbFoundationSpecify.AutoSize = True
        Me.rbFoundationSpecify.Location = New System.Drawing.Point(302, 28)
        Me.rbFoundationSpecify.Name = "rbFoundationSpecify"
        Me.rbFoundationSpecify.Size = New System.Drawing.Size(90, 17)
        Me.rbFoundationSpecify.TabIndex = 28
        Me.rbFoundationSpecify.Text = "Specify Value"
        Me.rbFoundationSpecify.UseVisualStyleBackColor = True
        '
        'rbFoundationCalculate
        '
        Me.rbFoundationCalculate.AutoSize = True
        Me.rbFoundationCalculate.Checked = True
        Me.rbFoundationCalculate.Location = New System.Drawing.Point(17, 28)
        Me.rbFoundationCalculate.Name = "rbFoundationCalculate"
        Me.rbFoundationCalculate.Size = New System.Drawing.Size(174, 17)
        Me.rbFoundationCalculate.TabIndex = 27
        Me.rbFoundationCalculate.TabStop = True
        Me.rbFoundationCalculate.Text = "Calculate from conditioned area"
        Me.rbFoundationCalculate.UseVisualStyleBackColor = True
        '
        'lblFoundationArea
        '
        Me.lblFoundationArea.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFoundationArea.AutoSize = True
        Me.lblFoundationArea.Enabled = False
        Me.lblFoundationArea.Location = New System.Drawing.Point(319, 58)
        Me.lblFoundationArea.Name = "lblFoundationArea"
        Me.lblFoundationArea.Size = New System.Drawing.Size(158, 13)
        Me.lblFoundationArea.TabIndex = 25
        Me.lblFoundationArea.Text = "Area of Building's Foundation (m²)"
        '
        'txtFoundationArea
        '
        Me.txtFoundationArea.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFoundationArea.BackColor = System.Drawing.SystemColors.Window
        Me.txtFoundationArea.Enabled = False
        Me.txtFoundationArea.Location = New System.Drawing.Point(483, 55)
        Me.txtFoundationArea.Name = "txtFoundationArea"
        Me.txtFoundationArea.Size = New System.Drawing.Size(94, 20)
        Me.txtFoundationArea.TabIndex = 26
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
        Me.tvaInfiltration.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.MultiSameParent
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
        Me.btnUVRefresh.Location = New System.Drawing.Point(610, 210)
        Me.btnUVRefresh.Name = "btnUVRefresh"
        Me.btnUVRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnUVRefresh.TabIndex = 4
        Me.btnUVRefresh.Text = "Refresh"
        Me.btnUVRefresh.UseVisualStyleBackColor = True
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(23, 243)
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
        Me.lvwUValuesIreland.Size = New System.Drawing.Size(315, 200)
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
        Me.Label11.Location = New System.Drawing.Point(377, 273)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(279, 13)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "Ui-Calc = Calculated individual element U-Values [W/m²K]"
        '
        'lblStep4Label3
        '
        Me.lblStep4Label3.AutoSize = True
        Me.lblStep4Label3.Location = New System.Drawing.Point(36, 398)
        Me.lblStep4Label3.Name = "lblStep4Label3"
        Me.lblStep4Label3.Size = New System.Drawing.Size(453, 13)
        Me.lblStep4Label3.TabIndex = 1
        Me.lblStep4Label3.Text = "*** Display windows and similar glazing are not required to meet the standard giv" & _
    "en in this table."
        '
        'lblStep4Label2
        '
        Me.lblStep4Label2.AutoSize = True
        Me.lblStep4Label2.Location = New System.Drawing.Point(36, 372)
        Me.lblStep4Label2.Name = "lblStep4Label2"
        Me.lblStep4Label2.Size = New System.Drawing.Size(604, 13)
        Me.lblStep4Label2.TabIndex = 1
        Me.lblStep4Label2.Text = "** Automatic U-value check by the tool does not apply to curtain walls whose limi" & _
    "ting standards are similar to those for windows."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(37, 347)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(350, 13)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "* There might be more than one surface exceeding the limiting standards."
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(36, Panel1MinWidth)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(308, 13)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Ua-Calc = Calculated area-weighted average U-Values [W/m²K]"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(36, 273)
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
        Me.lvwUValues.Size = New System.Drawing.Size(662, 200)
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
        'WizardPageBase11
        '
        Me.WizardPageBase11.Controls.Add(Me.tlpLSSetup)
        Me.WizardPageBase11.Description = "Manage Lighting Designs and select one to be active."
        Me.WizardPageBase11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase11.Index = 6
        Me.WizardPageBase11.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageBase11.Name = "WizardPageBase11"
        Me.WizardPageBase11.Size = New System.Drawing.Size(763, 569)
        Me.WizardPageBase11.TabIndex = 0
        Me.WizardPageBase11.Title = "Select Active Lighting Design"
        Me.WizardPageBase11.WizardPageParent = Me.WizardForm1
        '
        'tlpLSSetup
        '
        Me.tlpLSSetup.ColumnCount = 3
        Me.tlpLSSetup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpLSSetup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 600.0!))
        Me.tlpLSSetup.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpLSSetup.Controls.Add(Me.flpLSActive, 1, 1)
        Me.tlpLSSetup.Controls.Add(Me.TableLayoutPanelLS, 1, 2)
        Me.tlpLSSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpLSSetup.Location = New System.Drawing.Point(0, 0)
        Me.tlpLSSetup.Name = "tlpLSSetup"
        Me.tlpLSSetup.RowCount = 4
        Me.tlpLSSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.tlpLSSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpLSSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.tlpLSSetup.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpLSSetup.Size = New System.Drawing.Size(763, 569)
        Me.tlpLSSetup.TabIndex = 0
        '
        'flpLSActive
        '
        Me.flpLSActive.Controls.Add(Me.lblLSActive)
        Me.flpLSActive.Controls.Add(Me.lblLSName)
        Me.flpLSActive.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpLSActive.Location = New System.Drawing.Point(84, 43)
        Me.flpLSActive.Name = "flpLSActive"
        Me.flpLSActive.Size = New System.Drawing.Size(594, 24)
        Me.flpLSActive.TabIndex = 1
        '
        'lblLSActive
        '
        Me.lblLSActive.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblLSActive.AutoSize = True
        Me.lblLSActive.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLSActive.Location = New System.Drawing.Point(3, 0)
        Me.lblLSActive.Name = "lblLSActive"
        Me.lblLSActive.Size = New System.Drawing.Size(98, 17)
        Me.lblLSActive.TabIndex = 0
        Me.lblLSActive.Text = "Active Design:"
        '
        'lblLSName
        '
        Me.lblLSName.AutoSize = True
        Me.lblLSName.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLSName.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblLSName.Location = New System.Drawing.Point(107, 0)
        Me.lblLSName.Name = "lblLSName"
        Me.lblLSName.Size = New System.Drawing.Size(126, 17)
        Me.lblLSName.TabIndex = 1
        Me.lblLSName.Text = "[Name Goes Here]"
        '
        'TableLayoutPanelLS
        '
        Me.TableLayoutPanelLS.ColumnCount = 2
        Me.TableLayoutPanelLS.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelLS.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanelLS.Controls.Add(Me.tvwLSSetups, 0, 0)
        Me.TableLayoutPanelLS.Controls.Add(Me.flpLSButtons, 1, 0)
        Me.TableLayoutPanelLS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelLS.Location = New System.Drawing.Point(84, 73)
        Me.TableLayoutPanelLS.Name = "TableLayoutPanelLS"
        Me.TableLayoutPanelLS.RowCount = 1
        Me.TableLayoutPanelLS.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelLS.Size = New System.Drawing.Size(594, 294)
        Me.TableLayoutPanelLS.TabIndex = 2
        '
        'tvwLSSetups
        '
        Me.tvwLSSetups.BackColor = System.Drawing.SystemColors.Window
        Me.tvwLSSetups.Columns.Add(Me.tcLSName)
        Me.tvwLSSetups.Columns.Add(Me.tcLSDesc)
        Me.tvwLSSetups.DefaultToolTipProvider = Nothing
        Me.tvwLSSetups.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwLSSetups.DragDropMarkColor = System.Drawing.Color.Black
        Me.tvwLSSetups.FullRowSelect = True
        Me.tvwLSSetups.LineColor = System.Drawing.SystemColors.ControlDark
        Me.tvwLSSetups.Location = New System.Drawing.Point(3, 3)
        Me.tvwLSSetups.Model = Nothing
        Me.tvwLSSetups.Name = "tvwLSSetups"
        Me.tvwLSSetups.NodeControls.Add(Me.nodLSActive)
        Me.tvwLSSetups.NodeControls.Add(Me.nodLSName)
        Me.tvwLSSetups.NodeControls.Add(Me.nodLSDesc)
        Me.tvwLSSetups.SelectedNode = Nothing
        Me.tvwLSSetups.ShowLines = False
        Me.tvwLSSetups.ShowPlusMinus = False
        Me.tvwLSSetups.Size = New System.Drawing.Size(478, 288)
        Me.tvwLSSetups.TabIndex = 0
        Me.tvwLSSetups.Text = "tvwLSSetups"
        Me.tvwLSSetups.UseColumns = True
        '
        'tcLSName
        '
        Me.tcLSName.Header = "Setup"
        Me.tcLSName.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcLSName.TooltipText = Nothing
        Me.tcLSName.Width = 120
        '
        'tcLSDesc
        '
        Me.tcLSDesc.Header = "Description"
        Me.tcLSDesc.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcLSDesc.TooltipText = Nothing
        Me.tcLSDesc.Width = 200
        '
        'nodLSActive
        '
        Me.nodLSActive.DataPropertyName = "Image"
        Me.nodLSActive.LeftMargin = 1
        Me.nodLSActive.ParentColumn = Me.tcLSName
        '
        'nodLSName
        '
        Me.nodLSName.DataPropertyName = "Name"
        Me.nodLSName.EditOnClick = True
        Me.nodLSName.IncrementalSearchEnabled = True
        Me.nodLSName.LeftMargin = 3
        Me.nodLSName.ParentColumn = Me.tcLSName
        Me.nodLSName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'nodLSDesc
        '
        Me.nodLSDesc.DataPropertyName = "Description"
        Me.nodLSDesc.EditOnClick = True
        Me.nodLSDesc.IncrementalSearchEnabled = True
        Me.nodLSDesc.LeftMargin = 3
        Me.nodLSDesc.ParentColumn = Me.tcLSDesc
        Me.nodLSDesc.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'flpLSButtons
        '
        Me.flpLSButtons.Controls.Add(Me.btnLSAdd)
        Me.flpLSButtons.Controls.Add(Me.btnLSCopy)
        Me.flpLSButtons.Controls.Add(Me.btnLSDel)
        Me.flpLSButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpLSButtons.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.flpLSButtons.Location = New System.Drawing.Point(487, 3)
        Me.flpLSButtons.Name = "flpLSButtons"
        Me.flpLSButtons.Size = New System.Drawing.Size(104, 288)
        Me.flpLSButtons.TabIndex = 1
        '
        'btnLSAdd
        '
        Me.btnLSAdd.Image = CType(resources.GetObject("btnLSAdd.Image"), System.Drawing.Image)
        Me.btnLSAdd.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLSAdd.Location = New System.Drawing.Point(3, 3)
        Me.btnLSAdd.Name = "btnLSAdd"
        Me.btnLSAdd.Size = New System.Drawing.Size(100, 30)
        Me.btnLSAdd.TabIndex = 0
        Me.btnLSAdd.Text = "Make Active"
        Me.btnLSAdd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLSAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnLSAdd.UseVisualStyleBackColor = True
        '
        'btnLSCopy
        '
        Me.btnLSCopy.Image = CType(resources.GetObject("btnLSCopy.Image"), System.Drawing.Image)
        Me.btnLSCopy.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLSCopy.Location = New System.Drawing.Point(3, 39)
        Me.btnLSCopy.Name = "btnLSCopy"
        Me.btnLSCopy.Size = New System.Drawing.Size(100, 30)
        Me.btnLSCopy.TabIndex = 1
        Me.btnLSCopy.Text = "Copy"
        Me.btnLSCopy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLSCopy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnLSCopy.UseVisualStyleBackColor = True
        '
        'btnLSDel
        '
        Me.btnLSDel.Image = CType(resources.GetObject("btnLSDel.Image"), System.Drawing.Image)
        Me.btnLSDel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLSDel.Location = New System.Drawing.Point(3, 75)
        Me.btnLSDel.Name = "btnLSDel"
        Me.btnLSDel.Size = New System.Drawing.Size(100, 30)
        Me.btnLSDel.TabIndex = 2
        Me.btnLSDel.Text = "Delete"
        Me.btnLSDel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLSDel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnLSDel.UseVisualStyleBackColor = True
        '
        'WizardPageBase7
        '
        Me.WizardPageBase7.Controls.Add(Me.SplitContainer1)
        Me.WizardPageBase7.Description = "Set the Lighting Control Strategy."
        Me.WizardPageBase7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageBase7.Index = 7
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
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TableLayoutPanel2)
        Me.SplitContainer1.Panel1MinSize = Panel1MinWidth
        Me.SplitContainer1.Panel2.AutoScroll = True
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Panel2MinSize = 330
        Me.SplitContainer1.Size = New System.Drawing.Size(763, 569)
        Me.SplitContainer1.SplitterDistance = Panel1MinWidth
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 4
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 145.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.tvaLighting, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.toolstripLightingControl, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.txtLightingFilter, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblLightingFilter, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(763, 569)
        Me.TableLayoutPanel2.TabIndex = 3
        '
        'tvaLighting
        '
        Me.tvaLighting.BackColor = System.Drawing.SystemColors.Window
        Me.tvaLighting.Columns.Add(Me.TreeColumn1)
        Me.tvaLighting.Columns.Add(Me.TreeColumn2)
        Me.tvaLighting.Columns.Add(Me.TreeColumn3)
        Me.tvaLighting.Columns.Add(Me.TreeColumn15)
        Me.tvaLighting.Columns.Add(Me.TreeColumn4)
        Me.tvaLighting.Columns.Add(Me.TreeColumn17)
        Me.tvaLighting.Columns.Add(Me.tcLightingEfficiency)
        Me.tvaLighting.Columns.Add(Me.TreeColumn5)
        Me.tvaLighting.Columns.Add(Me.TreeColumn6)
        Me.tvaLighting.Columns.Add(Me.TreeColumn16)
        Me.tvaLighting.Columns.Add(Me.TreeColumn7)
        Me.tvaLighting.Columns.Add(Me.TreeColumn18)
        Me.tvaLighting.Columns.Add(Me.TreeColumn19)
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
        Me.tvaLighting.Location = New System.Drawing.Point(3, 53)
        Me.tvaLighting.Margin = New System.Windows.Forms.Padding(3, 3, 10, 10)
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
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox20)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox21)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox16)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox8)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox9)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox10)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox11)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox12)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox15)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox17)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox18)
        Me.tvaLighting.NodeControls.Add(Me.NodeTextBox19)
        Me.tvaLighting.Padding = New System.Windows.Forms.Padding(10)
        Me.tvaLighting.SelectedNode = Nothing
        Me.tvaLighting.SelectionMode = EDSL.Controls.Tree.TreeSelectionMode.Multi
        Me.tvaLighting.Size = New System.Drawing.Size(750, 506)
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
        'TreeColumn15
        '
        Me.TreeColumn15.Header = "Constant Illuminance Control"
        Me.TreeColumn15.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn15.TooltipText = Nothing
        '
        'TreeColumn4
        '
        Me.TreeColumn4.Header = "Lighting Efficacy"
        Me.TreeColumn4.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn4.TooltipText = Nothing
        '
        'TreeColumn17
        '
        Me.TreeColumn17.Header = "Maintenance Factor"
        Me.TreeColumn17.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn17.TooltipText = Nothing
        '
        'tcLightingEfficiency
        '
        Me.tcLightingEfficiency.Header = "General Lighting Gain (W/m2)"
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
        'TreeColumn16
        '
        Me.TreeColumn16.Header = "Design Illuminance"
        Me.TreeColumn16.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn16.TooltipText = Nothing
        '
        'TreeColumn7
        '
        Me.TreeColumn7.Header = "NCM Activity Room Illuminance"
        Me.TreeColumn7.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn7.TooltipText = Nothing
        '
        'TreeColumn18
        '
        Me.TreeColumn18.Header = "NCM Min Illuminance"
        Me.TreeColumn18.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn18.TooltipText = Nothing
        '
        'TreeColumn19
        '
        Me.TreeColumn19.Header = "NCM Max Illuminance"
        Me.TreeColumn19.SortOrder = System.Windows.Forms.SortOrder.None
        Me.TreeColumn19.TooltipText = Nothing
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
        'NodeTextBox20
        '
        Me.NodeTextBox20.DataPropertyName = "NCMMinIlluminance"
        Me.NodeTextBox20.EditEnabled = False
        Me.NodeTextBox20.IncrementalSearchEnabled = True
        Me.NodeTextBox20.LeftMargin = 3
        Me.NodeTextBox20.ParentColumn = Me.TreeColumn18
        '
        'NodeTextBox21
        '
        Me.NodeTextBox21.DataPropertyName = "NCMMaxIlluminance"
        Me.NodeTextBox21.EditEnabled = False
        Me.NodeTextBox21.IncrementalSearchEnabled = True
        Me.NodeTextBox21.LeftMargin = 3
        Me.NodeTextBox21.ParentColumn = Me.TreeColumn19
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
    End Sub


End Class
