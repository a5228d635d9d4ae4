Partial Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTBDWizard))
        Me.TabCertDetails.Padding = New System.Windows.Forms.Padding(3)
        Me.TabCertDetails.Size = New System.Drawing.Size(755, 543)
        Me.TabCertDetails.TabIndex = 7
        Me.TabCertDetails.Text = "Certifier Details"
        Me.TabCertDetails.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel9
        '
        Me.TableLayoutPanel9.ColumnCount = 2
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel9.Controls.Add(Me.txtCertName, 1, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.Label16, 0, 7)
        Me.TableLayoutPanel9.Controls.Add(Me.Label39, 0, 1)
        Me.TableLayoutPanel9.Controls.Add(Me.Label43, 0, 11)
        Me.TableLayoutPanel9.Controls.Add(Me.txtCertEmail, 1, 1)
        Me.TableLayoutPanel9.Controls.Add(Me.lblEPCGenCode, 0, 10)
        Me.TableLayoutPanel9.Controls.Add(Me.Label42, 0, 8)
        Me.TableLayoutPanel9.Controls.Add(Me.txtAccreditationSchemeWeb, 1, 7)
        Me.TableLayoutPanel9.Controls.Add(Me.txtCertTelephone, 1, 2)
        Me.TableLayoutPanel9.Controls.Add(Me.txtCertAddress, 1, 3)
        Me.TableLayoutPanel9.Controls.Add(Me.Label41, 0, 6)
        Me.TableLayoutPanel9.Controls.Add(Me.txtCertCity, 1, 4)
        Me.TableLayoutPanel9.Controls.Add(Me.txtCertPostcode, 1, 5)
        Me.TableLayoutPanel9.Controls.Add(Me.Label25, 0, 5)
        Me.TableLayoutPanel9.Controls.Add(Me.txtAccreditationScheme, 1, 6)
        Me.TableLayoutPanel9.Controls.Add(Me.Label26, 0, 4)
        Me.TableLayoutPanel9.Controls.Add(Me.cmbQualifications, 1, 11)
        Me.TableLayoutPanel9.Controls.Add(Me.Label27, 0, 3)
        Me.TableLayoutPanel9.Controls.Add(Me.txtAssesorNumber, 1, 8)
        Me.TableLayoutPanel9.Controls.Add(Me.Label28, 0, 2)
        Me.TableLayoutPanel9.Controls.Add(Me.txtEPCgenCode, 1, 10)
        Me.TableLayoutPanel9.Controls.Add(Me.chkEPCgenkey, 1, 9)
        Me.TableLayoutPanel9.Controls.Add(Me.Label29, 0, 0)
        Me.TableLayoutPanel9.Location = New System.Drawing.Point(37, 31)
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        Me.TableLayoutPanel9.RowCount = 12
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel9.Size = New System.Drawing.Size(566, 426)
        Me.TableLayoutPanel9.TabIndex = 26
        '
        'txtCertName
        '
        Me.txtCertName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtCertName.Location = New System.Drawing.Point(165, 7)
        Me.txtCertName.Name = "txtCertName"
        Me.txtCertName.Size = New System.Drawing.Size(175, 20)
        Me.txtCertName.TabIndex = 2
        '
        'Label16
        '
        Me.Label16.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(48, 249)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(111, 26)
        Me.Label16.TabIndex = 22
        Me.Label16.Text = "Protocol Organisation " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Web Address"
        '
        'Label39
        '
        Me.Label39.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(127, 46)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(32, 13)
        Me.Label39.TabIndex = 24
        Me.Label39.Text = "Email"
        '
        'Label43
        '
        Me.Label43.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(89, 399)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(70, 13)
        Me.Label43.TabIndex = 15
        Me.Label43.Text = "Qualifications"
        Me.Label43.Visible = False
        '
        'txtCertEmail
        '
        Me.txtCertEmail.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtCertEmail.Location = New System.Drawing.Point(165, 42)
        Me.txtCertEmail.Name = "txtCertEmail"
        Me.txtCertEmail.Size = New System.Drawing.Size(175, 20)
        Me.txtCertEmail.TabIndex = 25
        '
        'lblEPCGenCode
        '
        Me.lblEPCGenCode.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lblEPCGenCode.AutoSize = True
        Me.lblEPCGenCode.Location = New System.Drawing.Point(3, 361)
        Me.lblEPCGenCode.Name = "lblEPCGenCode"
        Me.lblEPCGenCode.Size = New System.Drawing.Size(156, 13)
        Me.lblEPCGenCode.TabIndex = 18
        Me.lblEPCGenCode.Text = "EPCgen.net Authorisation Code"
        Me.lblEPCGenCode.Visible = False
        '
        'Label42
        '
        Me.Label42.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(70, 291)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(89, 13)
        Me.Label42.TabIndex = 13
        Me.Label42.Text = "Assessor Number"
        '
        'txtAccreditationSchemeWeb
        '
        Me.txtAccreditationSchemeWeb.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtAccreditationSchemeWeb.Location = New System.Drawing.Point(165, 252)
        Me.txtAccreditationSchemeWeb.Name = "txtAccreditationSchemeWeb"
        Me.txtAccreditationSchemeWeb.Size = New System.Drawing.Size(239, 20)
        Me.txtAccreditationSchemeWeb.TabIndex = 23
        '
        'txtCertTelephone
        '
        Me.txtCertTelephone.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtCertTelephone.Location = New System.Drawing.Point(165, 77)
        Me.txtCertTelephone.Name = "txtCertTelephone"
        Me.txtCertTelephone.Size = New System.Drawing.Size(175, 20)
        Me.txtCertTelephone.TabIndex = 4
        '
        'txtCertAddress
        '
        Me.txtCertAddress.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtCertAddress.Location = New System.Drawing.Point(165, 112)
        Me.txtCertAddress.Name = "txtCertAddress"
        Me.txtCertAddress.Size = New System.Drawing.Size(175, 20)
        Me.txtCertAddress.TabIndex = 6
        '
        'Label41
        '
        Me.Label41.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(43, 214)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(116, 26)
        Me.Label41.TabIndex = 11
        Me.Label41.Text = "Accreditation Scheme" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "/ Protocol Organisation"
        '
        'txtCertCity
        '
        Me.txtCertCity.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtCertCity.Location = New System.Drawing.Point(165, 147)
        Me.txtCertCity.Name = "txtCertCity"
        Me.txtCertCity.Size = New System.Drawing.Size(175, 20)
        Me.txtCertCity.TabIndex = 8
        '
        'txtCertPostcode
        '
        Me.txtCertPostcode.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtCertPostcode.Location = New System.Drawing.Point(165, 182)
        Me.txtCertPostcode.Name = "txtCertPostcode"
        Me.txtCertPostcode.Size = New System.Drawing.Size(175, 20)
        Me.txtCertPostcode.TabIndex = 10
        '
        'Label25
        '
        Me.Label25.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(107, 186)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(52, 13)
        Me.Label25.TabIndex = 9
        Me.Label25.Text = "Postcode"
        '
        'txtAccreditationScheme
        '
        Me.txtAccreditationScheme.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtAccreditationScheme.Location = New System.Drawing.Point(165, 217)
        Me.txtAccreditationScheme.Name = "txtAccreditationScheme"
        Me.txtAccreditationScheme.Size = New System.Drawing.Size(239, 20)
        Me.txtAccreditationScheme.TabIndex = 12
        '
        'Label26
        '
        Me.Label26.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(135, 151)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(24, 13)
        Me.Label26.TabIndex = 7
        Me.Label26.Text = "City"
        '
        'cmbQualifications
        '
        Me.cmbQualifications.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbQualifications.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbQualifications.Enabled = False
        Me.cmbQualifications.FormattingEnabled = True
        Me.cmbQualifications.Location = New System.Drawing.Point(165, 395)
        Me.cmbQualifications.Name = "cmbQualifications"
        Me.cmbQualifications.Size = New System.Drawing.Size(239, 21)
        Me.cmbQualifications.TabIndex = 16
        Me.cmbQualifications.Visible = False
        '
        'Label27
        '
        Me.Label27.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(114, 116)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(45, 13)
        Me.Label27.TabIndex = 5
        Me.Label27.Text = "Address"
        '
        'txtAssesorNumber
        '
        Me.txtAssesorNumber.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtAssesorNumber.Location = New System.Drawing.Point(165, 287)
        Me.txtAssesorNumber.MaxLength = 10
        Me.txtAssesorNumber.Name = "txtAssesorNumber"
        Me.txtAssesorNumber.Size = New System.Drawing.Size(239, 20)
        Me.txtAssesorNumber.TabIndex = 14
        '
        'Label28
        '
        Me.Label28.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(81, 81)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(78, 13)
        Me.Label28.TabIndex = 3
        Me.Label28.Text = "Telephone No."
        '
        'txtEPCgenCode
        '
        Me.txtEPCgenCode.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtEPCgenCode.Enabled = False
        Me.txtEPCgenCode.Location = New System.Drawing.Point(165, 357)
        Me.txtEPCgenCode.MaxLength = 8
        Me.txtEPCgenCode.Name = "txtEPCgenCode"
        Me.txtEPCgenCode.Size = New System.Drawing.Size(175, 20)
        Me.txtEPCgenCode.TabIndex = 19
        Me.txtEPCgenCode.Visible = False
        '
        'chkEPCgenkey
        '
        Me.chkEPCgenkey.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkEPCgenkey.AutoSize = True
        Me.chkEPCgenkey.Location = New System.Drawing.Point(165, 324)
        Me.chkEPCgenkey.Name = "chkEPCgenkey"
        Me.chkEPCgenkey.Size = New System.Drawing.Size(273, 17)
        Me.chkEPCgenkey.TabIndex = 17
        Me.chkEPCgenkey.Text = "I have been given a EPCgen.net Authorisation Code"
        Me.chkEPCgenkey.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(124, 11)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(35, 13)
        Me.Label29.TabIndex = 1
        Me.Label29.Text = "Name"
        '
        'btnSaveCertifierDetails
        '
        Me.btnSaveCertifierDetails.Location = New System.Drawing.Point(609, 41)
        Me.btnSaveCertifierDetails.Name = "btnSaveCertifierDetails"
        Me.btnSaveCertifierDetails.Size = New System.Drawing.Size(140, 30)
        Me.btnSaveCertifierDetails.TabIndex = 21
        Me.btnSaveCertifierDetails.Text = "Store in registry"
        Me.btnSaveCertifierDetails.UseVisualStyleBackColor = True
        '
        'btnLoadCertifierDetails
        '
        Me.btnLoadCertifierDetails.Location = New System.Drawing.Point(609, 6)
        Me.btnLoadCertifierDetails.Name = "btnLoadCertifierDetails"
        Me.btnLoadCertifierDetails.Size = New System.Drawing.Size(140, 30)
        Me.btnLoadCertifierDetails.TabIndex = 20
        Me.btnLoadCertifierDetails.Text = "Load from registry"
        Me.btnLoadCertifierDetails.UseVisualStyleBackColor = True
        '
        'TabEmployerDetails
        '
        Me.TabEmployerDetails.Controls.Add(Me.TableLayoutPanel10)
        Me.TabEmployerDetails.Controls.Add(Me.btnSaveEmployerDetails)
        Me.TabEmployerDetails.Controls.Add(Me.btnLoadEmployerDetails)
        Me.TabEmployerDetails.Location = New System.Drawing.Point(4, 22)
        Me.TabEmployerDetails.Name = "TabEmployerDetails"
        Me.TabEmployerDetails.Padding = New System.Windows.Forms.Padding(3)
        Me.TabEmployerDetails.Size = New System.Drawing.Size(755, 543)
        Me.TabEmployerDetails.TabIndex = 9
        Me.TabEmployerDetails.Text = "Employer Details"
        Me.TabEmployerDetails.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel10
        '
        Me.TableLayoutPanel10.ColumnCount = 2
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel10.Controls.Add(Me.txtEmployerName, 1, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.txtEmployerAddress, 1, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.cmbRelatedPartyDisclosure, 1, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.Label46, 0, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.Label47, 0, 3)
        Me.TableLayoutPanel10.Controls.Add(Me.Label45, 0, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.Label48, 0, 4)
        Me.TableLayoutPanel10.Controls.Add(Me.Label44, 0, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.Label49, 0, 5)
        Me.TableLayoutPanel10.Controls.Add(Me.Label50, 0, 6)
        Me.TableLayoutPanel10.Controls.Add(Me.Label51, 0, 7)
        Me.TableLayoutPanel10.Controls.Add(Me.dtpInsuranceExpiryDate, 1, 7)
        Me.TableLayoutPanel10.Controls.Add(Me.txtInsurer, 1, 3)
        Me.TableLayoutPanel10.Controls.Add(Me.dtpInsuranceStartDate, 1, 6)
        Me.TableLayoutPanel10.Controls.Add(Me.txtInsurancePolicyNumber, 1, 4)
        Me.TableLayoutPanel10.Controls.Add(Me.txtInsurancePILimit, 1, 5)
        Me.TableLayoutPanel10.Location = New System.Drawing.Point(46, 36)
        Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
        Me.TableLayoutPanel10.RowCount = 8
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.TableLayoutPanel10.Size = New System.Drawing.Size(497, 295)
        Me.TableLayoutPanel10.TabIndex = 19
        '
        'txtEmployerName
        '
        Me.txtEmployerName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtEmployerName.Location = New System.Drawing.Point(141, 7)
        Me.txtEmployerName.Name = "txtEmployerName"
        Me.txtEmployerName.Size = New System.Drawing.Size(268, 20)
        Me.txtEmployerName.TabIndex = 2
        '
        'txtEmployerAddress
        '
        Me.txtEmployerAddress.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtEmployerAddress.Location = New System.Drawing.Point(141, 42)
        Me.txtEmployerAddress.Name = "txtEmployerAddress"
        Me.txtEmployerAddress.Size = New System.Drawing.Size(268, 20)
        Me.txtEmployerAddress.TabIndex = 4
        '
        'cmbRelatedPartyDisclosure
        '
        Me.cmbRelatedPartyDisclosure.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbRelatedPartyDisclosure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRelatedPartyDisclosure.FormattingEnabled = True
        Me.cmbRelatedPartyDisclosure.Location = New System.Drawing.Point(141, 77)
        Me.cmbRelatedPartyDisclosure.Name = "cmbRelatedPartyDisclosure"
        Me.cmbRelatedPartyDisclosure.Size = New System.Drawing.Size(268, 21)
        Me.cmbRelatedPartyDisclosure.TabIndex = 6
        '
        'Label46
        '
        Me.Label46.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(12, 81)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(123, 13)
        Me.Label46.TabIndex = 5
        Me.Label46.Text = "Related Party Disclosure"
        '
        'Label47
        '
        Me.Label47.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(96, 116)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(39, 13)
        Me.Label47.TabIndex = 7
        Me.Label47.Text = "Insurer"
        '
        'Label45
        '
        Me.Label45.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(3, 46)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(132, 13)
        Me.Label45.TabIndex = 3
        Me.Label45.Text = "Employer/Trading Address"
        '
        'Label48
        '
        Me.Label48.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(10, 151)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(125, 13)
        Me.Label48.TabIndex = 9
        Me.Label48.Text = "Insurance Policy Number"
        '
        'Label44
        '
        Me.Label44.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(13, 11)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(122, 13)
        Me.Label44.TabIndex = 1
        Me.Label44.Text = "Employer/Trading Name"
        '
        'Label49
        '
        Me.Label49.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(29, 186)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(106, 13)
        Me.Label49.TabIndex = 11
        Me.Label49.Text = "Insurance PI Limit (£)"
        '
        'Label50
        '
        Me.Label50.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(30, 223)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(105, 13)
        Me.Label50.TabIndex = 13
        Me.Label50.Text = "Insurance Start Date"
        '
        'Label51
        '
        Me.Label51.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(24, 266)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(111, 13)
        Me.Label51.TabIndex = 15
        Me.Label51.Text = "Insurance Expiry Date"
        '
        'dtpInsuranceExpiryDate
        '
        Me.dtpInsuranceExpiryDate.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.dtpInsuranceExpiryDate.Location = New System.Drawing.Point(141, 262)
        Me.dtpInsuranceExpiryDate.Name = "dtpInsuranceExpiryDate"
        Me.dtpInsuranceExpiryDate.Size = New System.Drawing.Size(268, 20)
        Me.dtpInsuranceExpiryDate.TabIndex = 16
        '
        'txtInsurer
        '
        Me.txtInsurer.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtInsurer.Location = New System.Drawing.Point(141, 112)
        Me.txtInsurer.Name = "txtInsurer"
        Me.txtInsurer.Size = New System.Drawing.Size(268, 20)
        Me.txtInsurer.TabIndex = 8
        '
        'dtpInsuranceStartDate
        '
        Me.dtpInsuranceStartDate.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.dtpInsuranceStartDate.Location = New System.Drawing.Point(141, 220)
        Me.dtpInsuranceStartDate.Name = "dtpInsuranceStartDate"
        Me.dtpInsuranceStartDate.Size = New System.Drawing.Size(268, 20)
        Me.dtpInsuranceStartDate.TabIndex = 14
        '
        'txtInsurancePolicyNumber
        '
        Me.txtInsurancePolicyNumber.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtInsurancePolicyNumber.Location = New System.Drawing.Point(141, 147)
        Me.txtInsurancePolicyNumber.Name = "txtInsurancePolicyNumber"
        Me.txtInsurancePolicyNumber.Size = New System.Drawing.Size(268, 20)
        Me.txtInsurancePolicyNumber.TabIndex = 10
        '
        'txtInsurancePILimit
        '
        Me.txtInsurancePILimit.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtInsurancePILimit.Location = New System.Drawing.Point(141, 182)
        Me.txtInsurancePILimit.Name = "txtInsurancePILimit"
        Me.txtInsurancePILimit.Size = New System.Drawing.Size(268, 20)
        Me.txtInsurancePILimit.TabIndex = 12
        '
        'btnSaveEmployerDetails
        '
        Me.btnSaveEmployerDetails.Location = New System.Drawing.Point(588, 51)
        Me.btnSaveEmployerDetails.Name = "btnSaveEmployerDetails"
        Me.btnSaveEmployerDetails.Size = New System.Drawing.Size(140, 30)
        Me.btnSaveEmployerDetails.TabIndex = 18
        Me.btnSaveEmployerDetails.Text = "Store in registry"
        Me.btnSaveEmployerDetails.UseVisualStyleBackColor = True
        '
        'btnLoadEmployerDetails
        '
        Me.btnLoadEmployerDetails.Location = New System.Drawing.Point(588, 16)
        Me.btnLoadEmployerDetails.Name = "btnLoadEmployerDetails"
        Me.btnLoadEmployerDetails.Size = New System.Drawing.Size(140, 30)
        Me.btnLoadEmployerDetails.TabIndex = 17
        Me.btnLoadEmployerDetails.Text = "Load from registry"
        Me.btnLoadEmployerDetails.UseVisualStyleBackColor = True
        '
        'TabAirConditioningQuestionaire
        '
        Me.TabAirConditioningQuestionaire.Controls.Add(Me.TableLayoutPanel11)
        Me.TabAirConditioningQuestionaire.Location = New System.Drawing.Point(4, 22)
        Me.TabAirConditioningQuestionaire.Name = "TabAirConditioningQuestionaire"
        Me.TabAirConditioningQuestionaire.Padding = New System.Windows.Forms.Padding(3)
        Me.TabAirConditioningQuestionaire.Size = New System.Drawing.Size(755, 543)
        Me.TabAirConditioningQuestionaire.TabIndex = 11
        Me.TabAirConditioningQuestionaire.Text = "Air Conditioning Questionnaire"
        Me.TabAirConditioningQuestionaire.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel11
        '
        Me.TableLayoutPanel11.ColumnCount = 2
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel11.Controls.Add(Me.cmbAirCon, 1, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.Label56, 0, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.Label57, 0, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.Label58, 0, 2)
        Me.TableLayoutPanel11.Controls.Add(Me.Label59, 0, 3)
        Me.TableLayoutPanel11.Controls.Add(Me.cmbAirConInspection, 1, 3)
        Me.TableLayoutPanel11.Controls.Add(Me.txtExactTotalRatedOutput, 1, 2)
        Me.TableLayoutPanel11.Controls.Add(Me.cmbRatedOutput, 1, 1)
        Me.TableLayoutPanel11.Location = New System.Drawing.Point(64, 34)
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        Me.TableLayoutPanel11.RowCount = 4
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel11.Size = New System.Drawing.Size(583, 294)
        Me.TableLayoutPanel11.TabIndex = 8
        '
        'cmbAirCon
        '
        Me.cmbAirCon.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbAirCon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAirCon.FormattingEnabled = True
        Me.cmbAirCon.Location = New System.Drawing.Point(353, 18)
        Me.cmbAirCon.Name = "cmbAirCon"
        Me.cmbAirCon.Size = New System.Drawing.Size(190, 21)
        Me.cmbAirCon.TabIndex = 4
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label56.Location = New System.Drawing.Point(3, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(344, 58)
        Me.Label56.TabIndex = 0
        Me.Label56.Text = "Does the building have an air conditioning system?"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label57
        '
        Me.Label57.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label57.Location = New System.Drawing.Point(3, 58)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(344, 117)
        Me.Label57.TabIndex = 1
        Me.Label57.Text = resources.GetString("Label57.Text")
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label58
        '
        Me.Label58.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label58.Location = New System.Drawing.Point(3, 175)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(344, 58)
        Me.Label58.TabIndex = 2
        Me.Label58.Text = "What is the exact total effective rated output of the air conditioning in the bui" & _
    "lding in kW?"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label59
        '
        Me.Label59.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label59.Location = New System.Drawing.Point(3, 233)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(344, 61)
        Me.Label59.TabIndex = 3
        Me.Label59.Text = "Has an air conditioning inspection been commissioned for compliance with Energy P" & _
    "erformance of Buildings regulations?"
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbAirConInspection
        '
        Me.cmbAirConInspection.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbAirConInspection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAirConInspection.Enabled = False
        Me.cmbAirConInspection.FormattingEnabled = True
        Me.cmbAirConInspection.Location = New System.Drawing.Point(353, 253)
        Me.cmbAirConInspection.Name = "cmbAirConInspection"
        Me.cmbAirConInspection.Size = New System.Drawing.Size(190, 21)
        Me.cmbAirConInspection.TabIndex = 7
        '
        'txtExactTotalRatedOutput
        '
        Me.txtExactTotalRatedOutput.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtExactTotalRatedOutput.Enabled = False
        Me.txtExactTotalRatedOutput.Location = New System.Drawing.Point(353, 194)
        Me.txtExactTotalRatedOutput.Name = "txtExactTotalRatedOutput"
        Me.txtExactTotalRatedOutput.Size = New System.Drawing.Size(190, 20)
        Me.txtExactTotalRatedOutput.TabIndex = 6
        '
        'cmbRatedOutput
        '
        Me.cmbRatedOutput.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cmbRatedOutput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRatedOutput.Enabled = False
        Me.cmbRatedOutput.FormattingEnabled = True
        Me.cmbRatedOutput.Location = New System.Drawing.Point(353, 106)
        Me.cmbRatedOutput.Name = "cmbRatedOutput"
        Me.cmbRatedOutput.Size = New System.Drawing.Size(190, 21)
        Me.cmbRatedOutput.TabIndex = 5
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
        Me.btnEditRec.Location = New System.Drawing.Point(Me.Panel2MaxWidth, 3)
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
        Me.WizardPageBase8.Index = 10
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
        Me.tcDemandSystem.Width = Me.Panel1MinWidth
        '
        'tcDemandType
        '
        Me.tcDemandType.Header = "Demand Control Type"
        Me.tcDemandType.SortOrder = System.Windows.Forms.SortOrder.None
        Me.tcDemandType.TooltipText = Nothing
        Me.tcDemandType.Width = Me.Panel1MinWidth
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
        'ErrorProvider1
        '
        Me.ErrorProvider1.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.ErrorProvider1.ContainerControl = Me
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
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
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
        Me.WizardPageBase11.ResumeLayout(False)
        Me.tlpLSSetup.ResumeLayout(False)
        Me.flpLSActive.ResumeLayout(False)
        Me.flpLSActive.PerformLayout()
        Me.TableLayoutPanelLS.ResumeLayout(False)
        Me.flpLSButtons.ResumeLayout(False)
        Me.WizardPageBase7.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.toolstripLightingControl.ResumeLayout(False)
        Me.toolstripLightingControl.PerformLayout()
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
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel7.PerformLayout()
        Me.TabProjDetails.ResumeLayout(False)
        Me.tlpProjectDetails.ResumeLayout(False)
        Me.tlpProjectDetails.PerformLayout()
        Me.TabCertDetails.ResumeLayout(False)
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.TableLayoutPanel9.PerformLayout()
        Me.TabEmployerDetails.ResumeLayout(False)
        Me.TableLayoutPanel10.ResumeLayout(False)
        Me.TableLayoutPanel10.PerformLayout()
        Me.TabAirConditioningQuestionaire.ResumeLayout(False)
        Me.TableLayoutPanel11.ResumeLayout(False)
        Me.TableLayoutPanel11.PerformLayout()
        Me.TabRecommendations.ResumeLayout(False)
        Me.tlpRecommendations.ResumeLayout(False)
        Me.WizardPageBase8.ResumeLayout(False)
        Me.tlpENGEPC.ResumeLayout(False)
        Me.tlpENGEPC.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
