<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.wzdDaylight = New EDSL.Controls.Wizard.WizardForm()
        Me.WizardWelcomePage = New EDSL.Controls.Wizard.WizardWelcomePage()
        Me.WizardPageOptions = New EDSL.Controls.Wizard.WizardPageBase()
        Me.WizardPageWeather = New EDSL.Controls.Wizard.WizardPageBase()
        Me.WizardPageZoneSelect = New EDSL.Controls.Wizard.WizardPageBase()
        Me.WizardPageRunJobs = New EDSL.Controls.Wizard.WizardPageBase()
        Me.WizardPageSaveCBDM = New EDSL.Controls.Wizard.WizardPageBase()
        Me.WizardPageSummary = New EDSL.Controls.Wizard.WizardPageBase()
        Me.pnlOptions1 = New TasUserPeer.pnlStageOptions1()
        Me.pnlWeatherSelection = New TasUserPeer.pnlStageWeather()
        Me.pnlZoneSelection = New TasUserPeer.pnlZoneSelection()
        Me.pnlCalculation = New TasUserPeer.pnlStageCalcDistrib()
        Me.pnlSaveCBDM = New TasUserPeer.pnlSaveZoneData()
        Me.pnlDisplayReport = New TasUserPeer.pnlStageFinish()
        Me.WizardPageOptions.SuspendLayout()
        Me.WizardPageWeather.SuspendLayout()
        Me.WizardPageZoneSelect.SuspendLayout()
        Me.WizardPageRunJobs.SuspendLayout()
        Me.WizardPageSaveCBDM.SuspendLayout()
        Me.WizardPageSummary.SuspendLayout()
        Me.SuspendLayout()
        '
        'wzdDaylight
        '
        Me.wzdDaylight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzdDaylight.Location = New System.Drawing.Point(0, 0)
        Me.wzdDaylight.Name = "wzdDaylight"
        Me.wzdDaylight.PageIndex = 1
        Me.wzdDaylight.Pages.AddRange(New EDSL.Controls.Wizard.WizardPageBase() {Me.WizardWelcomePage, Me.WizardPageOptions, Me.WizardPageWeather, Me.WizardPageZoneSelect, Me.WizardPageRunJobs, Me.WizardPageSaveCBDM, Me.WizardPageSummary})
        Me.wzdDaylight.Size = New System.Drawing.Size(776, 541)
        Me.wzdDaylight.TabIndex = 0
        '
        'WizardWelcomePage
        '
        Me.WizardWelcomePage.BackColor = System.Drawing.Color.White
        Me.WizardWelcomePage.Description = ""
        Me.WizardWelcomePage.Description2 = "This wizard can distribute work across a Peer Network"
        Me.WizardWelcomePage.HeaderImage = CType(resources.GetObject("WizardWelcomePage.HeaderImage"), System.Drawing.Image)
        Me.WizardWelcomePage.Index = 0
        Me.WizardWelcomePage.Name = "WizardWelcomePage"
        Me.WizardWelcomePage.Size = New System.Drawing.Size(776, 494)
        Me.WizardWelcomePage.TabIndex = 0
        Me.WizardWelcomePage.Title = "Welcome to the Peer to Peer Wizard"
        Me.WizardWelcomePage.WizardPageParent = Me.wzdDaylight
        '
        'WizardPageOptions
        '
        Me.WizardPageOptions.Controls.Add(Me.pnlOptions1)
        Me.WizardPageOptions.Description = "Enter the variables for the analysis."
        Me.WizardPageOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageOptions.Index = 1
        Me.WizardPageOptions.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageOptions.Name = "WizardPageOptions"
        Me.WizardPageOptions.Size = New System.Drawing.Size(760, 430)
        Me.WizardPageOptions.TabIndex = 0
        Me.WizardPageOptions.Title = "Calculation Input"
        Me.WizardPageOptions.WizardPageParent = Me.wzdDaylight
        '
        'WizardPageWeather
        '
        Me.WizardPageWeather.Controls.Add(Me.pnlWeatherSelection)
        Me.WizardPageWeather.Description = "Select the weather data for the analysis and calibrate the direct and diffuse ra" &
    "diation to the sky model."
        Me.WizardPageWeather.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageWeather.Index = 2
        Me.WizardPageWeather.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageWeather.Name = "WizardPageWeather"
        Me.WizardPageWeather.Size = New System.Drawing.Size(760, 430)
        Me.WizardPageWeather.TabIndex = 0
        Me.WizardPageWeather.Title = "Weather Data"
        Me.WizardPageWeather.WizardPageParent = Me.wzdDaylight
        '
        'WizardPageZoneSelect
        '
        Me.WizardPageZoneSelect.Controls.Add(Me.pnlZoneSelection)
        Me.WizardPageZoneSelect.Description = "Choose which zones are included in the calculation."
        Me.WizardPageZoneSelect.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageZoneSelect.Index = 3
        Me.WizardPageZoneSelect.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageZoneSelect.Name = "WizardPageZoneSelect"
        Me.WizardPageZoneSelect.Size = New System.Drawing.Size(760, 430)
        Me.WizardPageZoneSelect.TabIndex = 0
        Me.WizardPageZoneSelect.Title = "Select Zones"
        Me.WizardPageZoneSelect.WizardPageParent = Me.wzdDaylight
        '
        'WizardPageRunJobs
        '
        Me.WizardPageRunJobs.Controls.Add(Me.pnlCalculation)
        Me.WizardPageRunJobs.Description = "Select the available computers and workers to distribute the analysis to across " &
    "the peer network. Any computers that you do not wish to send work can be exclude" &
    "d."
        Me.WizardPageRunJobs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageRunJobs.Index = 4
        Me.WizardPageRunJobs.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageRunJobs.Name = "WizardPageRunJobs"
        Me.WizardPageRunJobs.Size = New System.Drawing.Size(760, 424)
        Me.WizardPageRunJobs.TabIndex = 0
        Me.WizardPageRunJobs.Title = "Distribute Work"
        Me.WizardPageRunJobs.WizardPageParent = Me.wzdDaylight
        '
        'WizardPageSaveCBDM
        '
        Me.WizardPageSaveCBDM.Controls.Add(Me.pnlSaveCBDM)
        Me.WizardPageSaveCBDM.Description = "Results can be exported for use later, for example, to create yearly lighting pro" &
    "files in internal conditions."
        Me.WizardPageSaveCBDM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageSaveCBDM.Index = 5
        Me.WizardPageSaveCBDM.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageSaveCBDM.Name = "WizardPageSaveCBDM"
        Me.WizardPageSaveCBDM.Size = New System.Drawing.Size(760, 424)
        Me.WizardPageSaveCBDM.TabIndex = 0
        Me.WizardPageSaveCBDM.Title = "Save CBDM Results"
        Me.WizardPageSaveCBDM.WizardPageParent = Me.wzdDaylight
        '
        'WizardPageSummary
        '
        Me.WizardPageSummary.Controls.Add(Me.pnlDisplayReport)
        Me.WizardPageSummary.Description = "The results for the current run are displayed below. The report can be re-created" &
    " after closing this wizard by clicking the ""Analysis\Reports\CBDM Report"" menu it" &
    "em in the Tas 3D Modeller."
        Me.WizardPageSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardPageSummary.FinishPage = True
        Me.WizardPageSummary.Index = 6
        Me.WizardPageSummary.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageSummary.Name = "WizardPageSummary"
        Me.WizardPageSummary.Size = New System.Drawing.Size(760, 424)
        Me.WizardPageSummary.TabIndex = 0
        Me.WizardPageSummary.Title = "Results Report"
        Me.WizardPageSummary.WizardPageParent = Me.wzdDaylight
        '
        'pnlOptions1
        '
        Me.pnlOptions1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.pnlOptions1.Location = New System.Drawing.Point(0, 0)
        Me.pnlOptions1.Name = "pnlOptions1"
        Me.pnlOptions1.Size = New System.Drawing.Size(756, 427)
        Me.pnlOptions1.TabIndex = 0
        '
        'pnlWeatherSelection
        '
        Me.pnlWeatherSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.pnlWeatherSelection.Location = New System.Drawing.Point(0, 0)
        Me.pnlWeatherSelection.Name = "pnlWeatherSelection"
        Me.pnlWeatherSelection.Size = New System.Drawing.Size(756, 430)
        Me.pnlWeatherSelection.TabIndex = 0
        '
        'pnlZoneSelection
        '
        Me.pnlZoneSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.pnlZoneSelection.Location = New System.Drawing.Point(0, 0)
        Me.pnlZoneSelection.Name = "pnlZoneSelection"
        Me.pnlZoneSelection.Size = New System.Drawing.Size(756, 430)
        Me.pnlZoneSelection.TabIndex = 0
        '
        'pnlCalculation
        '
        Me.pnlCalculation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.pnlCalculation.Location = New System.Drawing.Point(0, 0)
        Me.pnlCalculation.Name = "pnlCalculation"
        Me.pnlCalculation.Size = New System.Drawing.Size(760, 424)
        Me.pnlCalculation.TabIndex = 0
        '
        'pnlSaveCBDM
        '
        Me.pnlSaveCBDM.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.pnlSaveCBDM.Location = New System.Drawing.Point(0, 0)
        Me.pnlSaveCBDM.Name = "pnlSaveCBDM"
        Me.pnlSaveCBDM.Size = New System.Drawing.Size(760, 424)
        Me.pnlSaveCBDM.TabIndex = 0
        '
        'pnlDisplayReport
        '
        Me.pnlDisplayReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.pnlDisplayReport.bOutputSpreadsheet = True
        Me.pnlDisplayReport.Location = New System.Drawing.Point(8, 0)
        Me.pnlDisplayReport.Name = "pnlDisplayReport"
        Me.pnlDisplayReport.Size = New System.Drawing.Size(752, 424)
        Me.pnlDisplayReport.TabIndex = 1
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(776, 541)
        Me.Controls.Add(Me.wzdDaylight)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(588, 574)
        Me.Name = "frmMain"
        Me.Text = "Peer to Peer Wizard"
        Me.WizardPageOptions.ResumeLayout(False)
        Me.WizardPageWeather.ResumeLayout(False)
        Me.WizardPageZoneSelect.ResumeLayout(False)
        Me.WizardPageRunJobs.ResumeLayout(False)
        Me.WizardPageSaveCBDM.ResumeLayout(False)
        Me.WizardPageSummary.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents wzdDaylight As EDSL.Controls.Wizard.WizardForm
    Friend WithEvents WizardWelcomePage As EDSL.Controls.Wizard.WizardWelcomePage
    Friend WithEvents WizardPageOptions As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardPageWeather As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardPageZoneSelect As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardPageRunJobs As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardPageSaveCBDM As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardPageSummary As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents pnlOptions1 As pnlStageOptions1
    Friend WithEvents pnlWeatherSelection As pnlStageWeather
    Friend WithEvents pnlZoneSelection As pnlZoneSelection
    Friend WithEvents pnlSaveCBDM As pnlSaveZoneData
    Friend WithEvents pnlDisplayReport As pnlStageFinish
    Friend WithEvents pnlCalculation As pnlStageCalcBase
End Class
