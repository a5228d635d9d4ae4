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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.wizform = New EDSL.Controls.Wizard.WizardForm()
        Me.WizPageCreateDwellings = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PanelCreateDwellings = New SAPGeom.pnlCreateDwellings()
        Me.WizPageBuildingElements = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PanelBuildingElements = New SAPGeom.pnlBuildingElements()
        Me.WizPageLiving = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PanelLiving = New SAPGeom.pnlLivingAreas()
        Me.WizPageStoreys = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PanelStoreys = New SAPGeom.pnlStoreys()
        Me.WizPageFake = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PanelGenerate = New SAPGeom.pnlGenerate()
        Me.WizPageCreateDwellings.SuspendLayout()
        Me.WizPageBuildingElements.SuspendLayout()
        Me.WizPageLiving.SuspendLayout()
        Me.WizPageStoreys.SuspendLayout()
        Me.WizPageFake.SuspendLayout()
        Me.SuspendLayout()
        '
        'wizform
        '
        Me.wizform.AutoSize = True
        Me.wizform.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.wizform.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wizform.Location = New System.Drawing.Point(0, 0)
        Me.wizform.Name = "wizform"
        Me.wizform.PageIndex = 0
        Me.wizform.Pages.AddRange(New EDSL.Controls.Wizard.WizardPageBase() {Me.WizPageCreateDwellings, Me.WizPageBuildingElements, Me.WizPageLiving, Me.WizPageStoreys, Me.WizPageFake})
        Me.wizform.Size = New System.Drawing.Size(704, 522)
        Me.wizform.TabIndex = 1
        '
        'WizPageCreateDwellings
        '
        Me.WizPageCreateDwellings.Controls.Add(Me.PanelCreateDwellings)
        Me.WizPageCreateDwellings.Description = "Drag zones to create dwellings. Use cold areas to define unheated corridors and l" &
    "oft spaces, etc."
        Me.WizPageCreateDwellings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizPageCreateDwellings.Index = 0
        Me.WizPageCreateDwellings.Location = New System.Drawing.Point(0, 0)
        Me.WizPageCreateDwellings.Name = "WizPageCreateDwellings"
        Me.WizPageCreateDwellings.Size = New System.Drawing.Size(688, 411)
        Me.WizPageCreateDwellings.TabIndex = 0
        Me.WizPageCreateDwellings.Title = "1/5: Create Dwellings"
        Me.WizPageCreateDwellings.WizardPageParent = Me.wizform
        '
        'PanelCreateDwellings
        '
        Me.PanelCreateDwellings.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelCreateDwellings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelCreateDwellings.Location = New System.Drawing.Point(0, 0)
        Me.PanelCreateDwellings.Name = "PanelCreateDwellings"
        Me.PanelCreateDwellings.Size = New System.Drawing.Size(688, 411)
        Me.PanelCreateDwellings.TabIndex = 0
        '
        'WizPageBuildingElements
        '
        Me.WizPageBuildingElements.Controls.Add(Me.PanelBuildingElements)
        Me.WizPageBuildingElements.Description = "Choose appropriate types from the dropdown list. Use ""Ignore Element"" to disregar" &
    "d unwanted windows, e.g. ventilation louvres."
        Me.WizPageBuildingElements.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizPageBuildingElements.Index = 1
        Me.WizPageBuildingElements.Location = New System.Drawing.Point(0, 0)
        Me.WizPageBuildingElements.Name = "WizPageBuildingElements"
        Me.WizPageBuildingElements.Size = New System.Drawing.Size(424, 248)
        Me.WizPageBuildingElements.TabIndex = 0
        Me.WizPageBuildingElements.Title = "2/5: Specify Building Element Types"
        Me.WizPageBuildingElements.WizardPageParent = Me.wizform
        '
        'PanelBuildingElements
        '
        Me.PanelBuildingElements.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelBuildingElements.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBuildingElements.Location = New System.Drawing.Point(0, 0)
        Me.PanelBuildingElements.Name = "PanelBuildingElements"
        Me.PanelBuildingElements.Size = New System.Drawing.Size(424, 248)
        Me.PanelBuildingElements.TabIndex = 0
        '
        'WizPageLiving
        '
        Me.WizPageLiving.Controls.Add(Me.PanelLiving)
        Me.WizPageLiving.Description = "Use toolstrip buttons to assign living areas."
        Me.WizPageLiving.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizPageLiving.Index = 2
        Me.WizPageLiving.Location = New System.Drawing.Point(0, 0)
        Me.WizPageLiving.Name = "WizPageLiving"
        Me.WizPageLiving.Size = New System.Drawing.Size(424, 248)
        Me.WizPageLiving.TabIndex = 0
        Me.WizPageLiving.Title = "3/5: Assign Living Areas"
        Me.WizPageLiving.WizardPageParent = Me.wizform
        '
        'PanelLiving
        '
        Me.PanelLiving.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelLiving.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelLiving.isInitialised = False
        Me.PanelLiving.Location = New System.Drawing.Point(0, 0)
        Me.PanelLiving.Name = "PanelLiving"
        Me.PanelLiving.Size = New System.Drawing.Size(424, 248)
        Me.PanelLiving.TabIndex = 0
        '
        'WizPageStoreys
        '
        Me.WizPageStoreys.Controls.Add(Me.PanelStoreys)
        Me.WizPageStoreys.Description = "Drag zones to the correct storey. Create new storeys if required."
        Me.WizPageStoreys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizPageStoreys.Index = 3
        Me.WizPageStoreys.Location = New System.Drawing.Point(0, 0)
        Me.WizPageStoreys.Name = "WizPageStoreys"
        Me.WizPageStoreys.Size = New System.Drawing.Size(424, 248)
        Me.WizPageStoreys.TabIndex = 0
        Me.WizPageStoreys.Title = "4/5: Specify Storeys"
        Me.WizPageStoreys.WizardPageParent = Me.wizform
        '
        'PanelStoreys
        '
        Me.PanelStoreys.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelStoreys.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelStoreys.isInitialised = False
        Me.PanelStoreys.Location = New System.Drawing.Point(0, 0)
        Me.PanelStoreys.Name = "PanelStoreys"
        Me.PanelStoreys.Size = New System.Drawing.Size(424, 248)
        Me.PanelStoreys.TabIndex = 0
        '
        'WizPageFake
        '
        Me.WizPageFake.Controls.Add(Me.PanelGenerate)
        Me.WizPageFake.Description = "Select output options and press the ""Output SAP Geometry"" button to export geomet" &
    "ry to Excel."
        Me.WizPageFake.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizPageFake.HideNextButton = True
        Me.WizPageFake.Index = 4
        Me.WizPageFake.Location = New System.Drawing.Point(0, 0)
        Me.WizPageFake.Name = "WizPageFake"
        Me.WizPageFake.Size = New System.Drawing.Size(688, 411)
        Me.WizPageFake.TabIndex = 0
        Me.WizPageFake.Title = "5/5: Output SAP Data"
        Me.WizPageFake.WizardPageParent = Me.wizform
        '
        'PanelGenerate
        '
        Me.PanelGenerate.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelGenerate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelGenerate.Location = New System.Drawing.Point(0, 0)
        Me.PanelGenerate.Name = "PanelGenerate"
        Me.PanelGenerate.Size = New System.Drawing.Size(688, 411)
        Me.PanelGenerate.TabIndex = 0
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 522)
        Me.Controls.Add(Me.wizform)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(500, 400)
        Me.Name = "frmMain"
        Me.Text = "SAP Geometry Tool"
        Me.WizPageCreateDwellings.ResumeLayout(False)
        Me.WizPageBuildingElements.ResumeLayout(False)
        Me.WizPageLiving.ResumeLayout(False)
        Me.WizPageStoreys.ResumeLayout(False)
        Me.WizPageFake.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents wizform As EDSL.Controls.Wizard.WizardForm
    Friend WithEvents WizPageCreateDwellings As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents PanelCreateDwellings As pnlCreateDwellings
    Friend WithEvents WizPageFake As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents PanelGenerate As pnlGenerate
    Friend WithEvents WizPageBuildingElements As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents PanelBuildingElements As pnlBuildingElements
    Friend WithEvents WizPageStoreys As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents PanelStoreys As pnlStoreys
    Friend WithEvents WizPageLiving As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents PanelLiving As pnlLivingAreas
End Class
