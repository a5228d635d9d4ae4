<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.CDDWeatherDataReportBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.pgChooseDD = New EDSL.Controls.Wizard.WizardPageBase()
        Me.panelOptionsPage = New System.Windows.Forms.Panel()
        Me.wzdDesignDay = New EDSL.Controls.Wizard.WizardForm()
        Me.pgWelcome = New EDSL.Controls.Wizard.WizardWelcomePage()
        Me.pgCustomWeatherSelection = New EDSL.Controls.Wizard.WizardPageBase()
        Me.panelPageCustomWeatherSource = New System.Windows.Forms.Panel()
        Me.pgHDDZoneSetup = New EDSL.Controls.Wizard.WizardPageBase()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlparamsHDDZones = New System.Windows.Forms.Panel()
        Me.pgCDDZoneSetup = New EDSL.Controls.Wizard.WizardPageBase()
        Me.pnlParamsCDDZone = New System.Windows.Forms.Panel()
        Me.pgGenerate = New EDSL.Controls.Wizard.WizardPageBase()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.pgbProgress = New System.Windows.Forms.ProgressBar()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.pgReport = New EDSL.Controls.Wizard.WizardPageBase()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.pgFinish = New EDSL.Controls.Wizard.WizardFinalPage()
        Me.pnlPageReports = New System.Windows.Forms.Panel()
        CType(Me.CDDWeatherDataReportBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pgChooseDD.SuspendLayout()
        Me.pgCustomWeatherSelection.SuspendLayout()
        Me.pgHDDZoneSetup.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.pgCDDZoneSetup.SuspendLayout()
        Me.pgGenerate.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pgReport.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CDDWeatherDataReportBindingSource
        '
        Me.CDDWeatherDataReportBindingSource.DataSource = GetType(CDDWeatherDataReport)
        '
        'pgChooseDD
        '
        Me.pgChooseDD.Controls.Add(Me.panelOptionsPage)
        Me.pgChooseDD.Description = "Decide if you wish to produce a heating design day, a cooling design day or both." &
    ""
        Me.pgChooseDD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgChooseDD.Index = 1
        Me.pgChooseDD.Location = New System.Drawing.Point(0, 0)
        Me.pgChooseDD.Name = "pgChooseDD"
        Me.pgChooseDD.Size = New System.Drawing.Size(968, 601)
        Me.pgChooseDD.TabIndex = 0
        Me.pgChooseDD.Title = "Select Design Day Type"
        Me.pgChooseDD.WizardPageParent = Me.wzdDesignDay
        '
        'panelOptionsPage
        '
        Me.panelOptionsPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelOptionsPage.Location = New System.Drawing.Point(0, 0)
        Me.panelOptionsPage.Name = "panelOptionsPage"
        Me.panelOptionsPage.Size = New System.Drawing.Size(968, 601)
        Me.panelOptionsPage.TabIndex = 1
        '
        'wzdDesignDay
        '
        Me.wzdDesignDay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzdDesignDay.Location = New System.Drawing.Point(0, 0)
        Me.wzdDesignDay.Name = "wzdDesignDay"
        Me.wzdDesignDay.PageIndex = 6
        Me.wzdDesignDay.Pages.AddRange(New EDSL.Controls.Wizard.WizardPageBase() {Me.pgWelcome, Me.pgChooseDD, Me.pgCustomWeatherSelection, Me.pgHDDZoneSetup, Me.pgCDDZoneSetup, Me.pgGenerate, Me.pgReport, Me.pgFinish})
        Me.wzdDesignDay.Size = New System.Drawing.Size(984, 712)
        Me.wzdDesignDay.TabIndex = 0
        '
        'pgWelcome
        '
        Me.pgWelcome.BackColor = System.Drawing.Color.White
        Me.pgWelcome.Description = ""
        Me.pgWelcome.Description2 = "This wizard will guide you through the process of creating heating and cooling des" &
    "ign days, along with producing reports displaying the resulting loads."
        Me.pgWelcome.Index = 0
        Me.pgWelcome.Name = "pgWelcome"
        Me.pgWelcome.Size = New System.Drawing.Size(984, 665)
        Me.pgWelcome.TabIndex = 0
        Me.pgWelcome.Title = "Welcome to the Design Day Wizard"
        Me.pgWelcome.WizardPageParent = Me.wzdDesignDay
        '
        'pgCustomWeatherSelection
        '
        Me.pgCustomWeatherSelection.BackColor = System.Drawing.SystemColors.Control
        Me.pgCustomWeatherSelection.Controls.Add(Me.panelPageCustomWeatherSource)
        Me.pgCustomWeatherSelection.Description = "Decide which weather file you will use as the source weather for the cooling desi" &
    "gn day"
        Me.pgCustomWeatherSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgCustomWeatherSelection.Index = 2
        Me.pgCustomWeatherSelection.Location = New System.Drawing.Point(0, 0)
        Me.pgCustomWeatherSelection.Name = "pgCustomWeatherSelection"
        Me.pgCustomWeatherSelection.Size = New System.Drawing.Size(968, 601)
        Me.pgCustomWeatherSelection.TabIndex = 0
        Me.pgCustomWeatherSelection.Title = "Select Cooling Design Day Weather Source"
        Me.pgCustomWeatherSelection.WizardPageParent = Me.wzdDesignDay
        '
        'panelPageCustomWeatherSource
        '
        Me.panelPageCustomWeatherSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelPageCustomWeatherSource.Location = New System.Drawing.Point(0, 0)
        Me.panelPageCustomWeatherSource.Name = "panelPageCustomWeatherSource"
        Me.panelPageCustomWeatherSource.Size = New System.Drawing.Size(968, 601)
        Me.panelPageCustomWeatherSource.TabIndex = 0
        '
        'pgHDDZoneSetup
        '
        Me.pgHDDZoneSetup.Controls.Add(Me.TableLayoutPanel3)
        Me.pgHDDZoneSetup.Description = "Decide which zones you want to carry out the analysis for and setup up the zones." &
    ""
        Me.pgHDDZoneSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgHDDZoneSetup.Index = 4
        Me.pgHDDZoneSetup.Location = New System.Drawing.Point(0, 0)
        Me.pgHDDZoneSetup.Name = "pgHDDZoneSetup"
        Me.pgHDDZoneSetup.Size = New System.Drawing.Size(968, 601)
        Me.pgHDDZoneSetup.TabIndex = 0
        Me.pgHDDZoneSetup.Title = "Setup Zones for the Heating Design Day"
        Me.pgHDDZoneSetup.WizardPageParent = Me.wzdDesignDay
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.pnlparamsHDDZones, 0, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(968, 601)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'pnlparamsHDDZones
        '
        Me.pnlparamsHDDZones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlparamsHDDZones.Location = New System.Drawing.Point(3, 3)
        Me.pnlparamsHDDZones.Name = "pnlparamsHDDZones"
        Me.pnlparamsHDDZones.Size = New System.Drawing.Size(962, 595)
        Me.pnlparamsHDDZones.TabIndex = 0
        '
        'pgCDDZoneSetup
        '
        Me.pgCDDZoneSetup.Controls.Add(Me.pnlParamsCDDZone)
        Me.pgCDDZoneSetup.Description = "Decide which zones you want to carry out the analysis for and setup the internal " &
    "conditions applied ot these zones."
        Me.pgCDDZoneSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgCDDZoneSetup.Index = 5
        Me.pgCDDZoneSetup.Location = New System.Drawing.Point(0, 0)
        Me.pgCDDZoneSetup.Name = "pgCDDZoneSetup"
        Me.pgCDDZoneSetup.Size = New System.Drawing.Size(968, 601)
        Me.pgCDDZoneSetup.TabIndex = 0
        Me.pgCDDZoneSetup.Title = "Setup Zones for Cooling Design Day"
        Me.pgCDDZoneSetup.WizardPageParent = Me.wzdDesignDay
        '
        'pnlParamsCDDZone
        '
        Me.pnlParamsCDDZone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlParamsCDDZone.Location = New System.Drawing.Point(0, 0)
        Me.pnlParamsCDDZone.Name = "pnlParamsCDDZone"
        Me.pnlParamsCDDZone.Size = New System.Drawing.Size(968, 601)
        Me.pnlParamsCDDZone.TabIndex = 0
        '
        'pgGenerate
        '
        Me.pgGenerate.Controls.Add(Me.TableLayoutPanel1)
        Me.pgGenerate.Description = "The report is now being generated"
        Me.pgGenerate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgGenerate.Index = 6
        Me.pgGenerate.Location = New System.Drawing.Point(0, 0)
        Me.pgGenerate.Name = "pgGenerate"
        Me.pgGenerate.Size = New System.Drawing.Size(968, 601)
        Me.pgGenerate.TabIndex = 0
        Me.pgGenerate.Title = "Generating…"
        Me.pgGenerate.WizardPageParent = Me.wzdDesignDay
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 500.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.pgbProgress, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProgress, 1, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(968, 601)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'pgbProgress
        '
        Me.pgbProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgbProgress.Location = New System.Drawing.Point(237, 113)
        Me.pgbProgress.Name = "pgbProgress"
        Me.pgbProgress.Size = New System.Drawing.Size(494, 24)
        Me.pgbProgress.TabIndex = 0
        '
        'lblProgress
        '
        Me.lblProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(237, 88)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(494, 13)
        Me.lblProgress.TabIndex = 1
        Me.lblProgress.Text = "<Update Progress>"
        '
        'pgReport
        '
        Me.pgReport.Controls.Add(Me.TableLayoutPanel2)
        Me.pgReport.Description = Nothing
        Me.pgReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgReport.Index = 7
        Me.pgReport.Location = New System.Drawing.Point(0, 0)
        Me.pgReport.Name = "pgReport"
        Me.pgReport.Size = New System.Drawing.Size(968, 601)
        Me.pgReport.TabIndex = 0
        Me.pgReport.Title = Nothing
        Me.pgReport.WizardPageParent = Me.wzdDesignDay
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.pnlPageReports, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(968, 601)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'pgFinish
        '
        Me.pgFinish.BackColor = System.Drawing.Color.White
        Me.pgFinish.Description = ""
        Me.pgFinish.Description2 = ""
        Me.pgFinish.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgFinish.FinishPage = True
        Me.pgFinish.Index = 8
        Me.pgFinish.Location = New System.Drawing.Point(0, 0)
        Me.pgFinish.Name = "pgFinish"
        Me.pgFinish.Size = New System.Drawing.Size(984, 665)
        Me.pgFinish.TabIndex = 0
        Me.pgFinish.Title = ""
        Me.pgFinish.WelcomePage = True
        Me.pgFinish.WizardPageParent = Me.wzdDesignDay
        '
        'pnlPageReports
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.pnlPageReports, 2)
        Me.pnlPageReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPageReports.Location = New System.Drawing.Point(3, 3)
        Me.pnlPageReports.Name = "pnlPageReports"
        Me.TableLayoutPanel2.SetRowSpan(Me.pnlPageReports, 2)
        Me.pnlPageReports.Size = New System.Drawing.Size(962, 595)
        Me.pnlPageReports.TabIndex = 0
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 712)
        Me.Controls.Add(Me.wzdDesignDay)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1000, 750)
        Me.Name = "frmMain"
        Me.Text = "Design Day Wizard"
        CType(Me.CDDWeatherDataReportBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pgChooseDD.ResumeLayout(False)
        Me.pgCustomWeatherSelection.ResumeLayout(False)
        Me.pgHDDZoneSetup.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.pgCDDZoneSetup.ResumeLayout(False)
        Me.pgGenerate.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.pgReport.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pgChooseDD As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents wzdDesignDay As EDSL.Controls.Wizard.WizardForm
    Friend WithEvents pgWelcome As EDSL.Controls.Wizard.WizardWelcomePage
    Friend WithEvents tlpChooseDD As TableLayoutPanel
    Friend WithEvents pgCustomWeatherSelection As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents pgCDDZoneSetup As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents pnlParamsCDDZone As Panel
    Friend WithEvents pgGenerate As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents pgbProgress As ProgressBar
    Friend WithEvents lblProgress As Label
    Friend WithEvents pgReport As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents CDDWeatherDataReportBindingSource As BindingSource
    Friend WithEvents pgHDDZoneSetup As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents pnlparamsHDDZones As Panel
    Friend WithEvents pgFinish As EDSL.Controls.Wizard.WizardFinalPage
    Friend WithEvents panelOptionsPage As Panel
    Friend WithEvents panelPageCustomWeatherSource As Panel
    Friend WithEvents pnlPageReports As Panel
End Class
