<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class pnlStageOptions1
    Inherits TasUserPeer.pnlBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(pnlStageOptions1))
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.grpCBDMDetails = New System.Windows.Forms.GroupBox()
        Me.dudTimeStep = New System.Windows.Forms.DomainUpDown()
        Me.dtEndTime = New System.Windows.Forms.DateTimePicker()
        Me.dtStartTime = New System.Windows.Forms.DateTimePicker()
        Me.grpCBDM = New System.Windows.Forms.GroupBox()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.txtTargetLux = New System.Windows.Forms.TextBox()
        Me.tbxTimeFraction = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtExcessiveLux = New System.Windows.Forms.TextBox()
        Me.lblExcessive = New System.Windows.Forms.Label()
        Me.txtAcceptableLux = New System.Windows.Forms.TextBox()
        Me.lbAcceptable = New System.Windows.Forms.Label()
        Me.cboxCBDMCalcType = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCBDMDescription = New System.Windows.Forms.TextBox()
        Me.txtCBDMName = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpNetworkDir = New System.Windows.Forms.GroupBox()
        Me.rbLocal = New System.Windows.Forms.RadioButton()
        Me.rbDistributed = New System.Windows.Forms.RadioButton()
        Me.chkbxSendFilesDirect = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnDir = New System.Windows.Forms.Button()
        Me.txtWorkingDirectory = New System.Windows.Forms.TextBox()
        Me.grpAccuracy = New System.Windows.Forms.GroupBox()
        Me.chkOmitExternalSurfaces = New System.Windows.Forms.CheckBox()
        Me.cmbAccuracy = New System.Windows.Forms.ComboBox()
        Me.grpCalcAreas = New System.Windows.Forms.GroupBox()
        Me.chkGridAngle = New System.Windows.Forms.CheckBox()
        Me.txtGridSize = New System.Windows.Forms.TextBox()
        Me.txtGridMargin = New System.Windows.Forms.TextBox()
        Me.txtGridHeight = New System.Windows.Forms.TextBox()
        Me.lblGridSize = New System.Windows.Forms.Label()
        Me.lblGridMargin = New System.Windows.Forms.Label()
        Me.lblGridHeight = New System.Windows.Forms.Label()
        Me.grpSky = New System.Windows.Forms.GroupBox()
        Me.cmbMonth = New System.Windows.Forms.ComboBox()
        Me.lblMonth = New System.Windows.Forms.Label()
        Me.lblHour = New System.Windows.Forms.Label()
        Me.txtHour = New System.Windows.Forms.DomainUpDown()
        Me.lblDay = New System.Windows.Forms.Label()
        Me.txtDay = New System.Windows.Forms.DomainUpDown()
        Me.cmbSkyClarity = New System.Windows.Forms.ComboBox()
        Me.btnIESNA = New System.Windows.Forms.RadioButton()
        Me.btnCIE = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ttTimeFraction = New System.Windows.Forms.ToolTip(Me.components)
        Me.ttHoursPerYear = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpCBDMDetails.SuspendLayout()
        Me.grpCBDM.SuspendLayout()
        Me.grpNetworkDir.SuspendLayout()
        Me.grpAccuracy.SuspendLayout()
        Me.grpCalcAreas.SuspendLayout()
        Me.grpSky.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'grpCBDMDetails
        '
        Me.grpCBDMDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCBDMDetails.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.SetColumnSpan(Me.grpCBDMDetails, 2)
        Me.grpCBDMDetails.Controls.Add(Me.dudTimeStep)
        Me.grpCBDMDetails.Controls.Add(Me.dtEndTime)
        Me.grpCBDMDetails.Controls.Add(Me.dtStartTime)
        Me.grpCBDMDetails.Controls.Add(Me.grpCBDM)
        Me.grpCBDMDetails.Controls.Add(Me.cboxCBDMCalcType)
        Me.grpCBDMDetails.Controls.Add(Me.Label8)
        Me.grpCBDMDetails.Controls.Add(Me.Label4)
        Me.grpCBDMDetails.Controls.Add(Me.Label3)
        Me.grpCBDMDetails.Controls.Add(Me.txtCBDMDescription)
        Me.grpCBDMDetails.Controls.Add(Me.txtCBDMName)
        Me.grpCBDMDetails.Controls.Add(Me.Label6)
        Me.grpCBDMDetails.Controls.Add(Me.Label2)
        Me.grpCBDMDetails.Controls.Add(Me.Label1)
        Me.grpCBDMDetails.Location = New System.Drawing.Point(3, 218)
        Me.grpCBDMDetails.Name = "grpCBDMDetails"
        Me.grpCBDMDetails.Size = New System.Drawing.Size(638, 198)
        Me.grpCBDMDetails.TabIndex = 31
        Me.grpCBDMDetails.TabStop = False
        Me.grpCBDMDetails.Text = "CBDM Calculation Details"
        '
        'dudTimeStep
        '
        Me.dudTimeStep.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dudTimeStep.Location = New System.Drawing.Point(394, 80)
        Me.dudTimeStep.Name = "dudTimeStep"
        Me.dudTimeStep.ReadOnly = True
        Me.dudTimeStep.Size = New System.Drawing.Size(65, 20)
        Me.dudTimeStep.TabIndex = 36
        Me.dudTimeStep.Text = "60"
        '
        'dtEndTime
        '
        Me.dtEndTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtEndTime.CustomFormat = "HH:mm"
        Me.dtEndTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtEndTime.Location = New System.Drawing.Point(394, 52)
        Me.dtEndTime.Name = "dtEndTime"
        Me.dtEndTime.ShowUpDown = True
        Me.dtEndTime.Size = New System.Drawing.Size(65, 20)
        Me.dtEndTime.TabIndex = 35
        '
        'dtStartTime
        '
        Me.dtStartTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtStartTime.CustomFormat = "HH:mm"
        Me.dtStartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtStartTime.Location = New System.Drawing.Point(394, 24)
        Me.dtStartTime.Name = "dtStartTime"
        Me.dtStartTime.ShowUpDown = True
        Me.dtStartTime.Size = New System.Drawing.Size(65, 20)
        Me.dtStartTime.TabIndex = 35
        '
        'grpCBDM
        '
        Me.grpCBDM.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCBDM.BackColor = System.Drawing.SystemColors.Control
        Me.grpCBDM.Controls.Add(Me.lblTarget)
        Me.grpCBDM.Controls.Add(Me.txtTargetLux)
        Me.grpCBDM.Controls.Add(Me.tbxTimeFraction)
        Me.grpCBDM.Controls.Add(Me.Label7)
        Me.grpCBDM.Controls.Add(Me.txtExcessiveLux)
        Me.grpCBDM.Controls.Add(Me.lblExcessive)
        Me.grpCBDM.Controls.Add(Me.txtAcceptableLux)
        Me.grpCBDM.Controls.Add(Me.lbAcceptable)
        Me.grpCBDM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpCBDM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpCBDM.Location = New System.Drawing.Point(464, 12)
        Me.grpCBDM.Name = "grpCBDM"
        Me.grpCBDM.Size = New System.Drawing.Size(168, 129)
        Me.grpCBDM.TabIndex = 34
        Me.grpCBDM.TabStop = False
        Me.grpCBDM.Text = "CBDM Illuminance Levels (Lux)"
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Location = New System.Drawing.Point(22, 47)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(38, 13)
        Me.lblTarget.TabIndex = 30
        Me.lblTarget.Text = "Target"
        '
        'txtTargetLux
        '
        Me.txtTargetLux.Location = New System.Drawing.Point(94, 44)
        Me.txtTargetLux.Name = "txtTargetLux"
        Me.txtTargetLux.Size = New System.Drawing.Size(50, 20)
        Me.txtTargetLux.TabIndex = 29
        '
        'tbxTimeFraction
        '
        Me.tbxTimeFraction.Location = New System.Drawing.Point(94, 94)
        Me.tbxTimeFraction.Name = "tbxTimeFraction"
        Me.tbxTimeFraction.Size = New System.Drawing.Size(50, 20)
        Me.tbxTimeFraction.TabIndex = 27
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(22, 97)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 13)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "Time Fraction"
        '
        'txtExcessiveLux
        '
        Me.txtExcessiveLux.Location = New System.Drawing.Point(94, 69)
        Me.txtExcessiveLux.Name = "txtExcessiveLux"
        Me.txtExcessiveLux.Size = New System.Drawing.Size(50, 20)
        Me.txtExcessiveLux.TabIndex = 27
        '
        'lblExcessive
        '
        Me.lblExcessive.AutoSize = True
        Me.lblExcessive.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExcessive.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExcessive.Location = New System.Drawing.Point(22, 72)
        Me.lblExcessive.Name = "lblExcessive"
        Me.lblExcessive.Size = New System.Drawing.Size(55, 13)
        Me.lblExcessive.TabIndex = 28
        Me.lblExcessive.Text = "Excessive"
        '
        'txtAcceptableLux
        '
        Me.txtAcceptableLux.Location = New System.Drawing.Point(94, 20)
        Me.txtAcceptableLux.Name = "txtAcceptableLux"
        Me.txtAcceptableLux.Size = New System.Drawing.Size(50, 20)
        Me.txtAcceptableLux.TabIndex = 27
        '
        'lbAcceptable
        '
        Me.lbAcceptable.AutoSize = True
        Me.lbAcceptable.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAcceptable.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbAcceptable.Location = New System.Drawing.Point(22, 23)
        Me.lbAcceptable.Name = "lbAcceptable"
        Me.lbAcceptable.Size = New System.Drawing.Size(61, 13)
        Me.lbAcceptable.TabIndex = 28
        Me.lbAcceptable.Text = "Acceptable"
        '
        'cboxCBDMCalcType
        '
        Me.cboxCBDMCalcType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cboxCBDMCalcType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxCBDMCalcType.FormattingEnabled = True
        Me.cboxCBDMCalcType.Location = New System.Drawing.Point(86, 169)
        Me.cboxCBDMCalcType.Name = "cboxCBDMCalcType"
        Me.cboxCBDMCalcType.Size = New System.Drawing.Size(213, 21)
        Me.cboxCBDMCalcType.TabIndex = 33
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(342, 79)
        Me.Label8.MaximumSize = New System.Drawing.Size(60, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(50, 26)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "Timestep (mins)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(342, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "End Hour"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(341, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "Start Hour"
        '
        'txtCBDMDescription
        '
        Me.txtCBDMDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCBDMDescription.Location = New System.Drawing.Point(86, 53)
        Me.txtCBDMDescription.Multiline = True
        Me.txtCBDMDescription.Name = "txtCBDMDescription"
        Me.txtCBDMDescription.Size = New System.Drawing.Size(252, 113)
        Me.txtCBDMDescription.TabIndex = 3
        '
        'txtCBDMName
        '
        Me.txtCBDMName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCBDMName.Location = New System.Drawing.Point(86, 23)
        Me.txtCBDMName.Name = "txtCBDMName"
        Me.txtCBDMName.Size = New System.Drawing.Size(252, 20)
        Me.txtCBDMName.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(46, 170)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(34, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Type:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Description"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Name"
        '
        'grpNetworkDir
        '
        Me.grpNetworkDir.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpNetworkDir.AutoSize = True
        Me.grpNetworkDir.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.SetColumnSpan(Me.grpNetworkDir, 2)
        Me.grpNetworkDir.Controls.Add(Me.rbLocal)
        Me.grpNetworkDir.Controls.Add(Me.rbDistributed)
        Me.grpNetworkDir.Controls.Add(Me.chkbxSendFilesDirect)
        Me.grpNetworkDir.Controls.Add(Me.Label5)
        Me.grpNetworkDir.Controls.Add(Me.btnDir)
        Me.grpNetworkDir.Controls.Add(Me.txtWorkingDirectory)
        Me.grpNetworkDir.Location = New System.Drawing.Point(3, 422)
        Me.grpNetworkDir.Name = "grpNetworkDir"
        Me.grpNetworkDir.Size = New System.Drawing.Size(638, 85)
        Me.grpNetworkDir.TabIndex = 30
        Me.grpNetworkDir.TabStop = False
        Me.grpNetworkDir.Text = "Network Settings"
        '
        'rbLocal
        '
        Me.rbLocal.AutoSize = True
        Me.rbLocal.Location = New System.Drawing.Point(95, 16)
        Me.rbLocal.Name = "rbLocal"
        Me.rbLocal.Size = New System.Drawing.Size(75, 17)
        Me.rbLocal.TabIndex = 12
        Me.rbLocal.Text = "Local Only"
        Me.rbLocal.UseVisualStyleBackColor = True
        '
        'rbDistributed
        '
        Me.rbDistributed.AutoSize = True
        Me.rbDistributed.Checked = True
        Me.rbDistributed.Location = New System.Drawing.Point(14, 16)
        Me.rbDistributed.Name = "rbDistributed"
        Me.rbDistributed.Size = New System.Drawing.Size(75, 17)
        Me.rbDistributed.TabIndex = 11
        Me.rbDistributed.TabStop = True
        Me.rbDistributed.Text = "Distributed"
        Me.rbDistributed.UseVisualStyleBackColor = True
        '
        'chkbxSendFilesDirect
        '
        Me.chkbxSendFilesDirect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkbxSendFilesDirect.AutoSize = True
        Me.chkbxSendFilesDirect.Location = New System.Drawing.Point(486, 65)
        Me.chkbxSendFilesDirect.Name = "chkbxSendFilesDirect"
        Me.chkbxSendFilesDirect.Size = New System.Drawing.Size(113, 17)
        Me.chkbxSendFilesDirect.TabIndex = 10
        Me.chkbxSendFilesDirect.Text = "Send Files Directly"
        Me.chkbxSendFilesDirect.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(10, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(424, 20)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "This directory needs to be accessible by all computers that will be running calcu" & _
    "lations."
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnDir
        '
        Me.btnDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDir.Image = CType(resources.GetObject("btnDir.Image"), System.Drawing.Image)
        Me.btnDir.Location = New System.Drawing.Point(605, 38)
        Me.btnDir.Name = "btnDir"
        Me.btnDir.Size = New System.Drawing.Size(27, 23)
        Me.btnDir.TabIndex = 8
        Me.btnDir.UseVisualStyleBackColor = True
        '
        'txtWorkingDirectory
        '
        Me.txtWorkingDirectory.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWorkingDirectory.Location = New System.Drawing.Point(13, 35)
        Me.txtWorkingDirectory.Margin = New System.Windows.Forms.Padding(3, 3, 12, 3)
        Me.txtWorkingDirectory.Multiline = True
        Me.txtWorkingDirectory.Name = "txtWorkingDirectory"
        Me.txtWorkingDirectory.ReadOnly = True
        Me.txtWorkingDirectory.Size = New System.Drawing.Size(587, 28)
        Me.txtWorkingDirectory.TabIndex = 7
        '
        'grpAccuracy
        '
        Me.grpAccuracy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAccuracy.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.SetColumnSpan(Me.grpAccuracy, 2)
        Me.grpAccuracy.Controls.Add(Me.chkOmitExternalSurfaces)
        Me.grpAccuracy.Controls.Add(Me.cmbAccuracy)
        Me.grpAccuracy.Location = New System.Drawing.Point(3, 168)
        Me.grpAccuracy.Name = "grpAccuracy"
        Me.grpAccuracy.Size = New System.Drawing.Size(638, 44)
        Me.grpAccuracy.TabIndex = 5
        Me.grpAccuracy.TabStop = False
        Me.grpAccuracy.Text = "Accuracy"
        '
        'chkOmitExternalSurfaces
        '
        Me.chkOmitExternalSurfaces.AutoSize = True
        Me.chkOmitExternalSurfaces.Location = New System.Drawing.Point(313, 21)
        Me.chkOmitExternalSurfaces.Name = "chkOmitExternalSurfaces"
        Me.chkOmitExternalSurfaces.Size = New System.Drawing.Size(207, 17)
        Me.chkOmitExternalSurfaces.TabIndex = 3
        Me.chkOmitExternalSurfaces.Text = "Omit external surfaces from calculation"
        Me.chkOmitExternalSurfaces.UseVisualStyleBackColor = True
        '
        'cmbAccuracy
        '
        Me.cmbAccuracy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAccuracy.FormattingEnabled = True
        Me.cmbAccuracy.Items.AddRange(New Object() {"No reflection bounce", "One reflection bounce", "Reflectance convergence for preview", "Reflectance convergence for daylight factors", "Reflectance convergence for detailed analysis"})
        Me.cmbAccuracy.Location = New System.Drawing.Point(22, 17)
        Me.cmbAccuracy.Name = "cmbAccuracy"
        Me.cmbAccuracy.Size = New System.Drawing.Size(286, 21)
        Me.cmbAccuracy.TabIndex = 0
        '
        'grpCalcAreas
        '
        Me.grpCalcAreas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCalcAreas.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.SetColumnSpan(Me.grpCalcAreas, 2)
        Me.grpCalcAreas.Controls.Add(Me.chkGridAngle)
        Me.grpCalcAreas.Controls.Add(Me.txtGridSize)
        Me.grpCalcAreas.Controls.Add(Me.txtGridMargin)
        Me.grpCalcAreas.Controls.Add(Me.txtGridHeight)
        Me.grpCalcAreas.Controls.Add(Me.lblGridSize)
        Me.grpCalcAreas.Controls.Add(Me.lblGridMargin)
        Me.grpCalcAreas.Controls.Add(Me.lblGridHeight)
        Me.grpCalcAreas.Location = New System.Drawing.Point(3, 67)
        Me.grpCalcAreas.Name = "grpCalcAreas"
        Me.grpCalcAreas.Size = New System.Drawing.Size(638, 95)
        Me.grpCalcAreas.TabIndex = 4
        Me.grpCalcAreas.TabStop = False
        Me.grpCalcAreas.Text = "Calculation Areas"
        '
        'chkGridAngle
        '
        Me.chkGridAngle.AutoSize = True
        Me.chkGridAngle.Location = New System.Drawing.Point(306, 21)
        Me.chkGridAngle.Name = "chkGridAngle"
        Me.chkGridAngle.Size = New System.Drawing.Size(112, 17)
        Me.chkGridAngle.TabIndex = 2
        Me.chkGridAngle.Text = "Building grid angle"
        Me.chkGridAngle.UseVisualStyleBackColor = True
        '
        'txtGridSize
        '
        Me.txtGridSize.Location = New System.Drawing.Point(146, 69)
        Me.txtGridSize.Name = "txtGridSize"
        Me.txtGridSize.Size = New System.Drawing.Size(100, 20)
        Me.txtGridSize.TabIndex = 1
        Me.txtGridSize.Text = "0.5m"
        '
        'txtGridMargin
        '
        Me.txtGridMargin.Location = New System.Drawing.Point(146, 43)
        Me.txtGridMargin.Name = "txtGridMargin"
        Me.txtGridMargin.Size = New System.Drawing.Size(100, 20)
        Me.txtGridMargin.TabIndex = 1
        Me.txtGridMargin.Text = "0.5m"
        '
        'txtGridHeight
        '
        Me.txtGridHeight.Location = New System.Drawing.Point(146, 16)
        Me.txtGridHeight.Name = "txtGridHeight"
        Me.txtGridHeight.Size = New System.Drawing.Size(100, 20)
        Me.txtGridHeight.TabIndex = 1
        Me.txtGridHeight.Text = "0.9m"
        '
        'lblGridSize
        '
        Me.lblGridSize.AutoSize = True
        Me.lblGridSize.Location = New System.Drawing.Point(22, 72)
        Me.lblGridSize.Name = "lblGridSize"
        Me.lblGridSize.Size = New System.Drawing.Size(86, 13)
        Me.lblGridSize.TabIndex = 0
        Me.lblGridSize.Text = "Display Grid Size"
        '
        'lblGridMargin
        '
        Me.lblGridMargin.AutoSize = True
        Me.lblGridMargin.Location = New System.Drawing.Point(22, 46)
        Me.lblGridMargin.Name = "lblGridMargin"
        Me.lblGridMargin.Size = New System.Drawing.Size(112, 13)
        Me.lblGridMargin.TabIndex = 0
        Me.lblGridMargin.Text = "Area margin from walls"
        '
        'lblGridHeight
        '
        Me.lblGridHeight.AutoSize = True
        Me.lblGridHeight.Location = New System.Drawing.Point(22, 20)
        Me.lblGridHeight.Name = "lblGridHeight"
        Me.lblGridHeight.Size = New System.Drawing.Size(108, 13)
        Me.lblGridHeight.TabIndex = 0
        Me.lblGridHeight.Text = "Working plane height"
        '
        'grpSky
        '
        Me.grpSky.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSky.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.SetColumnSpan(Me.grpSky, 2)
        Me.grpSky.Controls.Add(Me.cmbMonth)
        Me.grpSky.Controls.Add(Me.lblMonth)
        Me.grpSky.Controls.Add(Me.lblHour)
        Me.grpSky.Controls.Add(Me.txtHour)
        Me.grpSky.Controls.Add(Me.lblDay)
        Me.grpSky.Controls.Add(Me.txtDay)
        Me.grpSky.Controls.Add(Me.cmbSkyClarity)
        Me.grpSky.Controls.Add(Me.btnIESNA)
        Me.grpSky.Controls.Add(Me.btnCIE)
        Me.grpSky.Location = New System.Drawing.Point(3, 3)
        Me.grpSky.Name = "grpSky"
        Me.grpSky.Size = New System.Drawing.Size(638, 58)
        Me.grpSky.TabIndex = 3
        Me.grpSky.TabStop = False
        Me.grpSky.Text = "Sky"
        '
        'cmbMonth
        '
        Me.cmbMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMonth.FormattingEnabled = True
        Me.cmbMonth.Items.AddRange(New Object() {"January", "February", "March", "April", "May", "June", "July", "August", "Septemper", "October", "November", "December"})
        Me.cmbMonth.Location = New System.Drawing.Point(313, 27)
        Me.cmbMonth.Name = "cmbMonth"
        Me.cmbMonth.Size = New System.Drawing.Size(98, 21)
        Me.cmbMonth.TabIndex = 7
        '
        'lblMonth
        '
        Me.lblMonth.AutoSize = True
        Me.lblMonth.Location = New System.Drawing.Point(339, 12)
        Me.lblMonth.Name = "lblMonth"
        Me.lblMonth.Size = New System.Drawing.Size(37, 13)
        Me.lblMonth.TabIndex = 6
        Me.lblMonth.Text = "Month"
        '
        'lblHour
        '
        Me.lblHour.AutoSize = True
        Me.lblHour.Location = New System.Drawing.Point(427, 12)
        Me.lblHour.Name = "lblHour"
        Me.lblHour.Size = New System.Drawing.Size(30, 13)
        Me.lblHour.TabIndex = 4
        Me.lblHour.Text = "Hour"
        '
        'txtHour
        '
        Me.txtHour.Items.Add("24")
        Me.txtHour.Items.Add("23")
        Me.txtHour.Items.Add("22")
        Me.txtHour.Items.Add("21")
        Me.txtHour.Items.Add("20")
        Me.txtHour.Items.Add("19")
        Me.txtHour.Items.Add("18")
        Me.txtHour.Items.Add("17")
        Me.txtHour.Items.Add("16")
        Me.txtHour.Items.Add("15")
        Me.txtHour.Items.Add("14")
        Me.txtHour.Items.Add("13")
        Me.txtHour.Items.Add("12")
        Me.txtHour.Items.Add("11")
        Me.txtHour.Items.Add("10")
        Me.txtHour.Items.Add("9")
        Me.txtHour.Items.Add("8")
        Me.txtHour.Items.Add("7")
        Me.txtHour.Items.Add("6")
        Me.txtHour.Items.Add("5")
        Me.txtHour.Items.Add("4")
        Me.txtHour.Items.Add("3")
        Me.txtHour.Items.Add("2")
        Me.txtHour.Items.Add("1")
        Me.txtHour.Location = New System.Drawing.Point(421, 27)
        Me.txtHour.Name = "txtHour"
        Me.txtHour.Size = New System.Drawing.Size(43, 20)
        Me.txtHour.TabIndex = 3
        '
        'lblDay
        '
        Me.lblDay.AutoSize = True
        Me.lblDay.Location = New System.Drawing.Point(262, 12)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(26, 13)
        Me.lblDay.TabIndex = 4
        Me.lblDay.Text = "Day"
        '
        'txtDay
        '
        Me.txtDay.Items.Add("31")
        Me.txtDay.Items.Add("30")
        Me.txtDay.Items.Add("29")
        Me.txtDay.Items.Add("28")
        Me.txtDay.Items.Add("27")
        Me.txtDay.Items.Add("26")
        Me.txtDay.Items.Add("25")
        Me.txtDay.Items.Add("24")
        Me.txtDay.Items.Add("23")
        Me.txtDay.Items.Add("22")
        Me.txtDay.Items.Add("21")
        Me.txtDay.Items.Add("20")
        Me.txtDay.Items.Add("19")
        Me.txtDay.Items.Add("18")
        Me.txtDay.Items.Add("17")
        Me.txtDay.Items.Add("16")
        Me.txtDay.Items.Add("15")
        Me.txtDay.Items.Add("14")
        Me.txtDay.Items.Add("13")
        Me.txtDay.Items.Add("12")
        Me.txtDay.Items.Add("11")
        Me.txtDay.Items.Add("10")
        Me.txtDay.Items.Add("9")
        Me.txtDay.Items.Add("8")
        Me.txtDay.Items.Add("7")
        Me.txtDay.Items.Add("6")
        Me.txtDay.Items.Add("5")
        Me.txtDay.Items.Add("4")
        Me.txtDay.Items.Add("3")
        Me.txtDay.Items.Add("2")
        Me.txtDay.Items.Add("1")
        Me.txtDay.Location = New System.Drawing.Point(256, 27)
        Me.txtDay.Name = "txtDay"
        Me.txtDay.Size = New System.Drawing.Size(43, 20)
        Me.txtDay.TabIndex = 3
        '
        'cmbSkyClarity
        '
        Me.cmbSkyClarity.BackColor = System.Drawing.SystemColors.Window
        Me.cmbSkyClarity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSkyClarity.FormattingEnabled = True
        Me.cmbSkyClarity.Items.AddRange(New Object() {"Overcast", "Intermediate", "Clear", "Uniform"})
        Me.cmbSkyClarity.Location = New System.Drawing.Point(126, 27)
        Me.cmbSkyClarity.Name = "cmbSkyClarity"
        Me.cmbSkyClarity.Size = New System.Drawing.Size(91, 21)
        Me.cmbSkyClarity.TabIndex = 2
        '
        'btnIESNA
        '
        Me.btnIESNA.AutoSize = True
        Me.btnIESNA.Location = New System.Drawing.Point(63, 28)
        Me.btnIESNA.Name = "btnIESNA"
        Me.btnIESNA.Size = New System.Drawing.Size(57, 17)
        Me.btnIESNA.TabIndex = 1
        Me.btnIESNA.TabStop = True
        Me.btnIESNA.Text = "IESNA"
        Me.btnIESNA.UseVisualStyleBackColor = True
        '
        'btnCIE
        '
        Me.btnCIE.AutoSize = True
        Me.btnCIE.Location = New System.Drawing.Point(13, 28)
        Me.btnCIE.Name = "btnCIE"
        Me.btnCIE.Size = New System.Drawing.Size(42, 17)
        Me.btnCIE.TabIndex = 0
        Me.btnCIE.TabStop = True
        Me.btnCIE.Text = "CIE"
        Me.btnCIE.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.grpSky, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.grpCalcAreas, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.grpAccuracy, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.grpCBDMDetails, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.grpNetworkDir, 0, 4)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 101.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 91.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(644, 510)
        Me.TableLayoutPanel1.TabIndex = 29
        '
        'ttTimeFraction
        '
        Me.ttTimeFraction.AutoPopDelay = 5000
        Me.ttTimeFraction.InitialDelay = 50
        Me.ttTimeFraction.ReshowDelay = 50
        '
        'ttHoursPerYear
        '
        Me.ttHoursPerYear.AutoPopDelay = 5000
        Me.ttHoursPerYear.InitialDelay = 50
        Me.ttHoursPerYear.ReshowDelay = 50
        '
        'pnlStageOptions1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "pnlStageOptions1"
        Me.Size = New System.Drawing.Size(647, 510)
        Me.grpCBDMDetails.ResumeLayout(False)
        Me.grpCBDMDetails.PerformLayout()
        Me.grpCBDM.ResumeLayout(False)
        Me.grpCBDM.PerformLayout()
        Me.grpNetworkDir.ResumeLayout(False)
        Me.grpNetworkDir.PerformLayout()
        Me.grpAccuracy.ResumeLayout(False)
        Me.grpAccuracy.PerformLayout()
        Me.grpCalcAreas.ResumeLayout(False)
        Me.grpCalcAreas.PerformLayout()
        Me.grpSky.ResumeLayout(False)
        Me.grpSky.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents grpCBDMDetails As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtCBDMDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtCBDMName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpNetworkDir As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpSky As System.Windows.Forms.GroupBox
    Friend WithEvents cmbMonth As System.Windows.Forms.ComboBox
    Friend WithEvents lblMonth As System.Windows.Forms.Label
    Friend WithEvents lblHour As System.Windows.Forms.Label
    Friend WithEvents txtHour As System.Windows.Forms.DomainUpDown
    Friend WithEvents lblDay As System.Windows.Forms.Label
    Friend WithEvents txtDay As System.Windows.Forms.DomainUpDown
    Friend WithEvents cmbSkyClarity As System.Windows.Forms.ComboBox
    Friend WithEvents btnIESNA As System.Windows.Forms.RadioButton
    Friend WithEvents btnCIE As System.Windows.Forms.RadioButton
    Friend WithEvents grpCalcAreas As System.Windows.Forms.GroupBox
    Friend WithEvents chkGridAngle As System.Windows.Forms.CheckBox
    Friend WithEvents txtGridSize As System.Windows.Forms.TextBox
    Friend WithEvents txtGridMargin As System.Windows.Forms.TextBox
    Friend WithEvents txtGridHeight As System.Windows.Forms.TextBox
    Friend WithEvents lblGridSize As System.Windows.Forms.Label
    Friend WithEvents lblGridMargin As System.Windows.Forms.Label
    Friend WithEvents lblGridHeight As System.Windows.Forms.Label
    Friend WithEvents grpAccuracy As System.Windows.Forms.GroupBox
    Friend WithEvents chkOmitExternalSurfaces As System.Windows.Forms.CheckBox
    Friend WithEvents cmbAccuracy As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnDir As System.Windows.Forms.Button
    Friend WithEvents txtWorkingDirectory As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboxCBDMCalcType As System.Windows.Forms.ComboBox
    Friend WithEvents grpCBDM As System.Windows.Forms.GroupBox
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents txtTargetLux As System.Windows.Forms.TextBox
    Friend WithEvents tbxTimeFraction As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtExcessiveLux As System.Windows.Forms.TextBox
    Friend WithEvents lblExcessive As System.Windows.Forms.Label
    Friend WithEvents txtAcceptableLux As System.Windows.Forms.TextBox
    Friend WithEvents lbAcceptable As System.Windows.Forms.Label
    Friend WithEvents ttTimeFraction As System.Windows.Forms.ToolTip
    Friend WithEvents ttHoursPerYear As System.Windows.Forms.ToolTip
    Friend WithEvents chkbxSendFilesDirect As System.Windows.Forms.CheckBox
    Friend WithEvents rbLocal As System.Windows.Forms.RadioButton
    Friend WithEvents rbDistributed As System.Windows.Forms.RadioButton
    Friend WithEvents dtEndTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtStartTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents dudTimeStep As System.Windows.Forms.DomainUpDown
End Class
