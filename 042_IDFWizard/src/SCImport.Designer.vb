Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SCImport
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.textboxSourceIDF = New System.Windows.Forms.TextBox()
        Me.SourceButton = New System.Windows.Forms.Button()
        Me.lblSelectSourceFile = New System.Windows.Forms.Label()
        Me.lblSpecifyNew = New System.Windows.Forms.Label()
        Me.textboxTBDName = New System.Windows.Forms.TextBox()
        Me.lblDestinationFolder = New System.Windows.Forms.Label()
        Me.FolderButton = New System.Windows.Forms.Button()
        Me.textboxDestFolder = New System.Windows.Forms.TextBox()
        Me.dialogGetIDFPath = New System.Windows.Forms.OpenFileDialog()
        Me.dialogGetDestinationFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.dialogGetLibraryFolder = New System.Windows.Forms.FolderBrowserDialog()
        Me.RadButtGALDAVIA = New System.Windows.Forms.RadioButton()
        Me.textboxGALDAVIA = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.buttonGALDAVIA = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.RadButtManual = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.textboxLatitude = New System.Windows.Forms.TextBox()
        Me.textboxLongitude = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.textboxTimeZone = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.dialogGetGALDAVIAPath = New System.Windows.Forms.OpenFileDialog()
        Me.comboWeather = New System.Windows.Forms.ComboBox()
        Me.CheckBoxBridging = New System.Windows.Forms.CheckBox()
        Me.textAddHtTrans = New System.Windows.Forms.TextBox()
        Me.labelAddHtTrans = New System.Windows.Forms.Label()
        Me.labelAddHtPerc = New System.Windows.Forms.Label()
        Me.CheckBoxICs = New System.Windows.Forms.CheckBox()
        Me.CheckBoxGroupICs = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUnusedConstr = New System.Windows.Forms.CheckBox()
        Me.CheckBoxInternalMass = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.CheckBoxBREDF = New System.Windows.Forms.CheckBox()
        Me.RadButtEPW = New System.Windows.Forms.RadioButton()
        Me.textboxEPW = New System.Windows.Forms.TextBox()
        Me.buttonEPW = New System.Windows.Forms.Button()
        Me.dialogGetEPWPath = New System.Windows.Forms.OpenFileDialog()
        Me.CheckBoxEPSS = New System.Windows.Forms.CheckBox()
        Me.EPSSButton = New System.Windows.Forms.Button()
        Me.tbEPSS = New System.Windows.Forms.TextBox()
        Me.dialogGetCSVPath = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cbAutoOpen = New System.Windows.Forms.CheckBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.GoButton = New System.Windows.Forms.Button()
        Me.cbTas3D = New System.Windows.Forms.CheckBox()
        Me.cbTBD = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'textboxSourceIDF
        '
        Me.textboxSourceIDF.Location = New System.Drawing.Point(34, 79)
        Me.textboxSourceIDF.Name = "textboxSourceIDF"
        Me.textboxSourceIDF.Size = New System.Drawing.Size(380, 20)
        Me.textboxSourceIDF.TabIndex = 2
        '
        'SourceButton
        '
        Me.SourceButton.Location = New System.Drawing.Point(420, 78)
        Me.SourceButton.Name = "SourceButton"
        Me.SourceButton.Size = New System.Drawing.Size(27, 20)
        Me.SourceButton.TabIndex = 3
        Me.SourceButton.Text = "..."
        Me.SourceButton.UseVisualStyleBackColor = True
        '
        'lblSelectSourceFile
        '
        Me.lblSelectSourceFile.AutoSize = True
        Me.lblSelectSourceFile.Location = New System.Drawing.Point(31, 63)
        Me.lblSelectSourceFile.Name = "lblSelectSourceFile"
        Me.lblSelectSourceFile.Size = New System.Drawing.Size(114, 13)
        Me.lblSelectSourceFile.TabIndex = 4
        Me.lblSelectSourceFile.Text = "Select source file (IDF)"
        '
        'lblSpecifyNew
        '
        Me.lblSpecifyNew.AutoSize = True
        Me.lblSpecifyNew.Location = New System.Drawing.Point(31, 107)
        Me.lblSpecifyNew.Name = "lblSpecifyNew"
        Me.lblSpecifyNew.Size = New System.Drawing.Size(134, 13)
        Me.lblSpecifyNew.TabIndex = 7
        Me.lblSpecifyNew.Text = "Specify name for new TBD"
        '
        'textboxTBDName
        '
        Me.textboxTBDName.Location = New System.Drawing.Point(34, 123)
        Me.textboxTBDName.Name = "textboxTBDName"
        Me.textboxTBDName.Size = New System.Drawing.Size(380, 20)
        Me.textboxTBDName.TabIndex = 5
        '
        'lblDestinationFolder
        '
        Me.lblDestinationFolder.AutoSize = True
        Me.lblDestinationFolder.Location = New System.Drawing.Point(31, 151)
        Me.lblDestinationFolder.Name = "lblDestinationFolder"
        Me.lblDestinationFolder.Size = New System.Drawing.Size(120, 13)
        Me.lblDestinationFolder.TabIndex = 10
        Me.lblDestinationFolder.Text = "Select destination folder"
        '
        'FolderButton
        '
        Me.FolderButton.Location = New System.Drawing.Point(420, 166)
        Me.FolderButton.Name = "FolderButton"
        Me.FolderButton.Size = New System.Drawing.Size(27, 20)
        Me.FolderButton.TabIndex = 9
        Me.FolderButton.Text = "..."
        Me.FolderButton.UseVisualStyleBackColor = True
        '
        'textboxDestFolder
        '
        Me.textboxDestFolder.Location = New System.Drawing.Point(34, 167)
        Me.textboxDestFolder.Name = "textboxDestFolder"
        Me.textboxDestFolder.Size = New System.Drawing.Size(380, 20)
        Me.textboxDestFolder.TabIndex = 8
        '
        'dialogGetIDFPath
        '
        Me.dialogGetIDFPath.FileName = "OpenFileDialog1"
        '
        'RadButtGALDAVIA
        '
        Me.RadButtGALDAVIA.AutoSize = True
        Me.RadButtGALDAVIA.Checked = True
        Me.RadButtGALDAVIA.Location = New System.Drawing.Point(17, 19)
        Me.RadButtGALDAVIA.Name = "RadButtGALDAVIA"
        Me.RadButtGALDAVIA.Size = New System.Drawing.Size(133, 17)
        Me.RadButtGALDAVIA.TabIndex = 14
        Me.RadButtGALDAVIA.TabStop = True
        Me.RadButtGALDAVIA.Text = "Select Tas weather file"
        Me.RadButtGALDAVIA.UseVisualStyleBackColor = True
        '
        'textboxGALDAVIA
        '
        Me.textboxGALDAVIA.Location = New System.Drawing.Point(19, 64)
        Me.textboxGALDAVIA.Name = "textboxGALDAVIA"
        Me.textboxGALDAVIA.Size = New System.Drawing.Size(380, 20)
        Me.textboxGALDAVIA.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(164, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Source weather database (GALDAVIA)"
        '
        'buttonGALDAVIA
        '
        Me.buttonGALDAVIA.Location = New System.Drawing.Point(405, 63)
        Me.buttonGALDAVIA.Name = "buttonGALDAVIA"
        Me.buttonGALDAVIA.Size = New System.Drawing.Size(27, 20)
        Me.buttonGALDAVIA.TabIndex = 17
        Me.buttonGALDAVIA.Text = "..."
        Me.buttonGALDAVIA.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 89)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(111, 13)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "No database selected"
        '
        'RadButtManual
        '
        Me.RadButtManual.AutoSize = True
        Me.RadButtManual.Location = New System.Drawing.Point(17, 205)
        Me.RadButtManual.Name = "RadButtManual"
        Me.RadButtManual.Size = New System.Drawing.Size(173, 17)
        Me.RadButtManual.TabIndex = 20
        Me.RadButtManual.Text = "Enter building location manually"
        Me.RadButtManual.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Enabled = False
        Me.Label7.Location = New System.Drawing.Point(25, 0)
        Me.Label7.Margin = New System.Windows.Forms.Padding(0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(45, 13)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "Latitude"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Enabled = False
        Me.Label8.Location = New System.Drawing.Point(144, 240)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(19, 13)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "°N"
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = True
        Me.Label9.Enabled = False
        Me.Label9.Location = New System.Drawing.Point(16, 0)
        Me.Label9.Margin = New System.Windows.Forms.Padding(0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(54, 13)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "Longitude"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Enabled = False
        Me.Label10.Location = New System.Drawing.Point(326, 240)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(18, 13)
        Me.Label10.TabIndex = 25
        Me.Label10.Text = "°E"
        '
        'textboxLatitude
        '
        Me.textboxLatitude.Enabled = False
        Me.textboxLatitude.Location = New System.Drawing.Point(89, 236)
        Me.textboxLatitude.Name = "textboxLatitude"
        Me.textboxLatitude.Size = New System.Drawing.Size(55, 20)
        Me.textboxLatitude.TabIndex = 26
        Me.textboxLatitude.Text = "51.48"
        Me.textboxLatitude.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'textboxLongitude
        '
        Me.textboxLongitude.Enabled = False
        Me.textboxLongitude.Location = New System.Drawing.Point(265, 237)
        Me.textboxLongitude.Name = "textboxLongitude"
        Me.textboxLongitude.Size = New System.Drawing.Size(55, 20)
        Me.textboxLongitude.TabIndex = 27
        Me.textboxLongitude.Text = "-0.45"
        Me.textboxLongitude.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Enabled = False
        Me.Label11.Location = New System.Drawing.Point(14, 0)
        Me.Label11.Margin = New System.Windows.Forms.Padding(0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 13)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "Time zone"
        '
        'textboxTimeZone
        '
        Me.textboxTimeZone.Enabled = False
        Me.textboxTimeZone.Location = New System.Drawing.Point(89, 274)
        Me.textboxTimeZone.Name = "textboxTimeZone"
        Me.textboxTimeZone.Size = New System.Drawing.Size(55, 20)
        Me.textboxTimeZone.TabIndex = 29
        Me.textboxTimeZone.Text = "0"
        Me.textboxTimeZone.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Enabled = False
        Me.Label12.Location = New System.Drawing.Point(150, 277)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(105, 13)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "hours ahead of GMT"
        '
        'dialogGetGALDAVIAPath
        '
        Me.dialogGetGALDAVIAPath.FileName = "OpenFileDialog1"
        '
        'comboWeather
        '
        Me.comboWeather.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboWeather.Enabled = False
        Me.comboWeather.FormattingEnabled = True
        Me.comboWeather.Location = New System.Drawing.Point(19, 105)
        Me.comboWeather.Name = "comboWeather"
        Me.comboWeather.Size = New System.Drawing.Size(380, 21)
        Me.comboWeather.TabIndex = 21
        '
        'CheckBoxBridging
        '
        Me.CheckBoxBridging.AutoSize = True
        Me.CheckBoxBridging.Location = New System.Drawing.Point(7, 94)
        Me.CheckBoxBridging.Name = "CheckBoxBridging"
        Me.CheckBoxBridging.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBoxBridging.Size = New System.Drawing.Size(158, 17)
        Me.CheckBoxBridging.TabIndex = 31
        Me.CheckBoxBridging.Text = "Account for thermal bridging"
        Me.CheckBoxBridging.UseVisualStyleBackColor = True
        '
        'textAddHtTrans
        '
        Me.textAddHtTrans.Enabled = False
        Me.textAddHtTrans.Location = New System.Drawing.Point(188, 114)
        Me.textAddHtTrans.Name = "textAddHtTrans"
        Me.textAddHtTrans.Size = New System.Drawing.Size(54, 20)
        Me.textAddHtTrans.TabIndex = 32
        Me.textAddHtTrans.Text = "10"
        Me.textAddHtTrans.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labelAddHtTrans
        '
        Me.labelAddHtTrans.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labelAddHtTrans.AutoSize = True
        Me.labelAddHtTrans.Location = New System.Drawing.Point(60, 0)
        Me.labelAddHtTrans.Margin = New System.Windows.Forms.Padding(0)
        Me.labelAddHtTrans.Name = "labelAddHtTrans"
        Me.labelAddHtTrans.Size = New System.Drawing.Size(115, 13)
        Me.labelAddHtTrans.TabIndex = 33
        Me.labelAddHtTrans.Text = "Additional heat transfer"
        '
        'labelAddHtPerc
        '
        Me.labelAddHtPerc.AutoSize = True
        Me.labelAddHtPerc.Location = New System.Drawing.Point(248, 117)
        Me.labelAddHtPerc.Name = "labelAddHtPerc"
        Me.labelAddHtPerc.Size = New System.Drawing.Size(15, 13)
        Me.labelAddHtPerc.TabIndex = 34
        Me.labelAddHtPerc.Text = "%"
        '
        'CheckBoxICs
        '
        Me.CheckBoxICs.AutoSize = True
        Me.CheckBoxICs.Location = New System.Drawing.Point(7, 19)
        Me.CheckBoxICs.Name = "CheckBoxICs"
        Me.CheckBoxICs.Size = New System.Drawing.Size(143, 17)
        Me.CheckBoxICs.TabIndex = 35
        Me.CheckBoxICs.Text = "Import internal conditions"
        Me.CheckBoxICs.UseVisualStyleBackColor = True
        '
        'CheckBoxGroupICs
        '
        Me.CheckBoxGroupICs.AutoSize = True
        Me.CheckBoxGroupICs.Location = New System.Drawing.Point(215, 19)
        Me.CheckBoxGroupICs.Name = "CheckBoxGroupICs"
        Me.CheckBoxGroupICs.Size = New System.Drawing.Size(185, 17)
        Me.CheckBoxGroupICs.TabIndex = 36
        Me.CheckBoxGroupICs.Text = "Group identical internal conditions"
        Me.CheckBoxGroupICs.UseVisualStyleBackColor = True
        '
        'CheckBoxUnusedConstr
        '
        Me.CheckBoxUnusedConstr.AutoSize = True
        Me.CheckBoxUnusedConstr.Location = New System.Drawing.Point(7, 69)
        Me.CheckBoxUnusedConstr.Name = "CheckBoxUnusedConstr"
        Me.CheckBoxUnusedConstr.Size = New System.Drawing.Size(159, 17)
        Me.CheckBoxUnusedConstr.TabIndex = 44
        Me.CheckBoxUnusedConstr.Text = "Import unused constructions"
        Me.CheckBoxUnusedConstr.UseVisualStyleBackColor = True
        '
        'CheckBoxInternalMass
        '
        Me.CheckBoxInternalMass.AutoSize = True
        Me.CheckBoxInternalMass.Location = New System.Drawing.Point(7, 44)
        Me.CheckBoxInternalMass.Name = "CheckBoxInternalMass"
        Me.CheckBoxInternalMass.Size = New System.Drawing.Size(119, 17)
        Me.CheckBoxInternalMass.TabIndex = 45
        Me.CheckBoxInternalMass.Text = "Import internal mass"
        Me.CheckBoxInternalMass.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.labelAddHtTrans, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(7, 117)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(175, 23)
        Me.TableLayoutPanel1.TabIndex = 47
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label9, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(189, 240)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(70, 16)
        Me.TableLayoutPanel2.TabIndex = 48
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Enabled = False
        Me.Label4.Location = New System.Drawing.Point(14, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 2)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Longitude"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.Label7, 0, 0)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(17, 239)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(70, 18)
        Me.TableLayoutPanel4.TabIndex = 49
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 1
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.Label11, 0, 0)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(17, 277)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(70, 18)
        Me.TableLayoutPanel5.TabIndex = 50
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 1
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 1
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel6.TabIndex = 0
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(54, 0)
        Me.Label13.Margin = New System.Windows.Forms.Padding(0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(115, 6)
        Me.Label13.TabIndex = 33
        Me.Label13.Text = "Additional heat transfer"
        '
        'CheckBoxBREDF
        '
        Me.CheckBoxBREDF.AutoSize = True
        Me.CheckBoxBREDF.Location = New System.Drawing.Point(215, 44)
        Me.CheckBoxBREDF.Name = "CheckBoxBREDF"
        Me.CheckBoxBREDF.Size = New System.Drawing.Size(174, 17)
        Me.CheckBoxBREDF.TabIndex = 53
        Me.CheckBoxBREDF.Text = "Calculate BRE Daylight Factors"
        Me.CheckBoxBREDF.UseVisualStyleBackColor = True
        '
        'RadButtEPW
        '
        Me.RadButtEPW.AutoSize = True
        Me.RadButtEPW.Location = New System.Drawing.Point(17, 145)
        Me.RadButtEPW.Name = "RadButtEPW"
        Me.RadButtEPW.Size = New System.Drawing.Size(202, 17)
        Me.RadButtEPW.TabIndex = 54
        Me.RadButtEPW.TabStop = True
        Me.RadButtEPW.Text = "Select EnergyPlus weather file (EPW)"
        Me.RadButtEPW.UseVisualStyleBackColor = True
        '
        'textboxEPW
        '
        Me.textboxEPW.Enabled = False
        Me.textboxEPW.Location = New System.Drawing.Point(19, 168)
        Me.textboxEPW.Name = "textboxEPW"
        Me.textboxEPW.Size = New System.Drawing.Size(380, 20)
        Me.textboxEPW.TabIndex = 55
        '
        'buttonEPW
        '
        Me.buttonEPW.Enabled = False
        Me.buttonEPW.Location = New System.Drawing.Point(405, 168)
        Me.buttonEPW.Name = "buttonEPW"
        Me.buttonEPW.Size = New System.Drawing.Size(29, 20)
        Me.buttonEPW.TabIndex = 56
        Me.buttonEPW.Text = "..."
        Me.buttonEPW.UseVisualStyleBackColor = True
        '
        'dialogGetEPWPath
        '
        Me.dialogGetEPWPath.FileName = "OpenFileDialog1"
        '
        'CheckBoxEPSS
        '
        Me.CheckBoxEPSS.AutoSize = True
        Me.CheckBoxEPSS.Location = New System.Drawing.Point(7, 11)
        Me.CheckBoxEPSS.Name = "CheckBoxEPSS"
        Me.CheckBoxEPSS.Size = New System.Drawing.Size(119, 17)
        Me.CheckBoxEPSS.TabIndex = 57
        Me.CheckBoxEPSS.Text = "Import shading data"
        Me.CheckBoxEPSS.UseVisualStyleBackColor = True
        '
        'EPSSButton
        '
        Me.EPSSButton.Location = New System.Drawing.Point(393, 33)
        Me.EPSSButton.Name = "EPSSButton"
        Me.EPSSButton.Size = New System.Drawing.Size(27, 20)
        Me.EPSSButton.TabIndex = 59
        Me.EPSSButton.Text = "..."
        Me.EPSSButton.UseVisualStyleBackColor = True
        '
        'tbEPSS
        '
        Me.tbEPSS.Location = New System.Drawing.Point(7, 34)
        Me.tbEPSS.Name = "tbEPSS"
        Me.tbEPSS.Size = New System.Drawing.Size(380, 20)
        Me.tbEPSS.TabIndex = 58
        '
        'dialogGetCSVPath
        '
        Me.dialogGetCSVPath.FileName = "OpenFileDialog1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadButtGALDAVIA)
        Me.GroupBox1.Controls.Add(Me.textboxGALDAVIA)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.buttonGALDAVIA)
        Me.GroupBox1.Controls.Add(Me.buttonEPW)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.textboxEPW)
        Me.GroupBox1.Controls.Add(Me.RadButtManual)
        Me.GroupBox1.Controls.Add(Me.RadButtEPW)
        Me.GroupBox1.Controls.Add(Me.comboWeather)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel5)
        Me.GroupBox1.Controls.Add(Me.textboxLatitude)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel4)
        Me.GroupBox1.Controls.Add(Me.textboxLongitude)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox1.Controls.Add(Me.textboxTimeZone)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Location = New System.Drawing.Point(463, 54)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(446, 318)
        Me.GroupBox1.TabIndex = 60
        Me.GroupBox1.TabStop = False
        '
        'cbAutoOpen
        '
        Me.cbAutoOpen.Location = New System.Drawing.Point(583, 412)
        Me.cbAutoOpen.Name = "cbAutoOpen"
        Me.cbAutoOpen.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cbAutoOpen.Size = New System.Drawing.Size(200, 17)
        Me.cbAutoOpen.TabIndex = 61
        Me.cbAutoOpen.Text = "Open TBD After Import"
        Me.cbAutoOpen.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(34, 406)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 62
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'GoButton
        '
        Me.GoButton.Location = New System.Drawing.Point(792, 406)
        Me.GoButton.Name = "GoButton"
        Me.GoButton.Size = New System.Drawing.Size(75, 23)
        Me.GoButton.TabIndex = 63
        Me.GoButton.Text = "Import"
        Me.GoButton.UseVisualStyleBackColor = True
        '
        'cbTas3D
        '
        Me.cbTas3D.AutoSize = True
        Me.cbTas3D.Location = New System.Drawing.Point(43, 12)
        Me.cbTas3D.Name = "cbTas3D"
        Me.cbTas3D.Size = New System.Drawing.Size(92, 17)
        Me.cbTas3D.TabIndex = 64
        Me.cbTas3D.Text = "Create Tas3D"
        Me.cbTas3D.UseVisualStyleBackColor = True
        '
        'cbTBD
        '
        Me.cbTBD.AutoSize = True
        Me.cbTBD.Checked = True
        Me.cbTBD.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbTBD.Location = New System.Drawing.Point(43, 36)
        Me.cbTBD.Name = "cbTBD"
        Me.cbTBD.Size = New System.Drawing.Size(82, 17)
        Me.cbTBD.TabIndex = 65
        Me.cbTBD.Text = "Create TBD"
        Me.cbTBD.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBoxBREDF)
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox2.Controls.Add(Me.CheckBoxInternalMass)
        Me.GroupBox2.Controls.Add(Me.CheckBoxUnusedConstr)
        Me.GroupBox2.Controls.Add(Me.CheckBoxGroupICs)
        Me.GroupBox2.Controls.Add(Me.CheckBoxICs)
        Me.GroupBox2.Controls.Add(Me.labelAddHtPerc)
        Me.GroupBox2.Controls.Add(Me.textAddHtTrans)
        Me.GroupBox2.Controls.Add(Me.CheckBoxBridging)
        Me.GroupBox2.Location = New System.Drawing.Point(27, 193)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(430, 151)
        Me.GroupBox2.TabIndex = 66
        Me.GroupBox2.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CheckBoxEPSS)
        Me.GroupBox3.Controls.Add(Me.EPSSButton)
        Me.GroupBox3.Controls.Add(Me.tbEPSS)
        Me.GroupBox3.Location = New System.Drawing.Point(27, 339)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(429, 61)
        Me.GroupBox3.TabIndex = 67
        Me.GroupBox3.TabStop = False
        '
        'SCImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cbTBD)
        Me.Controls.Add(Me.cbTas3D)
        Me.Controls.Add(Me.GoButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.cbAutoOpen)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblDestinationFolder)
        Me.Controls.Add(Me.FolderButton)
        Me.Controls.Add(Me.textboxDestFolder)
        Me.Controls.Add(Me.lblSpecifyNew)
        Me.Controls.Add(Me.textboxTBDName)
        Me.Controls.Add(Me.lblSelectSourceFile)
        Me.Controls.Add(Me.SourceButton)
        Me.Controls.Add(Me.textboxSourceIDF)
        Me.Name = "SCImport"
        Me.Size = New System.Drawing.Size(924, 441)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents textboxSourceIDF As TextBox
    Friend WithEvents SourceButton As Button
    Friend WithEvents lblSelectSourceFile As Label
    Friend WithEvents lblSpecifyNew As Label
    Friend WithEvents textboxTBDName As TextBox
    Friend WithEvents lblDestinationFolder As Label
    Friend WithEvents FolderButton As Button
    Friend WithEvents textboxDestFolder As TextBox
    Friend WithEvents dialogGetIDFPath As OpenFileDialog
    Friend WithEvents dialogGetDestinationFolder As FolderBrowserDialog
    Friend WithEvents dialogGetLibraryFolder As FolderBrowserDialog
    Friend WithEvents RadButtGALDAVIA As RadioButton
    Friend WithEvents textboxGALDAVIA As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents buttonGALDAVIA As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents RadButtManual As RadioButton
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents textboxLatitude As TextBox
    Friend WithEvents textboxLongitude As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents textboxTimeZone As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents dialogGetGALDAVIAPath As OpenFileDialog
    Friend WithEvents comboWeather As ComboBox
    Friend WithEvents CheckBoxBridging As CheckBox
    Friend WithEvents textAddHtTrans As TextBox
    Friend WithEvents labelAddHtTrans As Label
    Friend WithEvents labelAddHtPerc As Label
    Friend WithEvents CheckBoxICs As CheckBox
    Friend WithEvents CheckBoxGroupICs As CheckBox
    Friend WithEvents CheckBoxUnusedConstr As CheckBox
    Friend WithEvents CheckBoxInternalMass As CheckBox
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents Label4 As Label
    Friend WithEvents TableLayoutPanel4 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel6 As TableLayoutPanel
    Friend WithEvents Label13 As Label
    Friend WithEvents CheckBoxBREDF As CheckBox
    Friend WithEvents RadButtEPW As RadioButton
    Friend WithEvents textboxEPW As TextBox
    Friend WithEvents buttonEPW As Button
    Friend WithEvents dialogGetEPWPath As OpenFileDialog
    Friend WithEvents CheckBoxEPSS As CheckBox
    Friend WithEvents EPSSButton As Button
    Friend WithEvents tbEPSS As TextBox
    Friend WithEvents dialogGetCSVPath As OpenFileDialog
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cbAutoOpen As CheckBox
    Friend WithEvents CancelButton As Button
    Friend WithEvents GoButton As Button
    Friend WithEvents cbTas3D As CheckBox
    Friend WithEvents cbTBD As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
End Class
