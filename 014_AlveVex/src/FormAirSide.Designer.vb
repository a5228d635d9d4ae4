<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormAirSide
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAirSide))
        Me.wizform = New EDSL.Controls.Wizard.WizardForm()
        Me.wizPageFans = New EDSL.Controls.Wizard.WizardPageBase()
        Me.wizPageExch = New EDSL.Controls.Wizard.WizardPageBase()
        Me.PanelFans = New AlveVex.pnlFans()
        Me.PanelExchangers = New AlveVex.pnlExch()
        Me.wizPageFans.SuspendLayout()
        Me.wizPageExch.SuspendLayout()
        Me.SuspendLayout()
        '
        'wizform
        '
        Me.wizform.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wizform.Location = New System.Drawing.Point(0, 0)
        Me.wizform.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.wizform.Name = "wizform"
        Me.wizform.PageIndex = 0
        Me.wizform.Pages.AddRange(New EDSL.Controls.Wizard.WizardPageBase() {Me.wizPageFans, Me.wizPageExch})
        Me.wizform.Size = New System.Drawing.Size(939, 556)
        Me.wizform.TabIndex = 0
        '
        'wizPageFans
        '
        Me.wizPageFans.Controls.Add(Me.PanelFans)
        Me.wizPageFans.Description = Nothing
        Me.wizPageFans.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wizPageFans.Index = 0
        Me.wizPageFans.Location = New System.Drawing.Point(0, 0)
        Me.wizPageFans.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.wizPageFans.Name = "wizPageFans"
        Me.wizPageFans.Size = New System.Drawing.Size(923, 465)
        Me.wizPageFans.TabIndex = 0
        Me.wizPageFans.Title = "1/2: Fans"
        Me.wizPageFans.WizardPageParent = Me.wizform
        '
        'wizPageExch
        '
        Me.wizPageExch.Controls.Add(Me.PanelExchangers)
        Me.wizPageExch.Description = Nothing
        Me.wizPageExch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wizPageExch.FinishPage = True
        Me.wizPageExch.Index = 1
        Me.wizPageExch.Location = New System.Drawing.Point(0, 0)
        Me.wizPageExch.Name = "wizPageExch"
        Me.wizPageExch.Size = New System.Drawing.Size(923, 465)
        Me.wizPageExch.TabIndex = 0
        Me.wizPageExch.Title = "2/2: Exchangers"
        Me.wizPageExch.WizardPageParent = Me.wizform
        '
        'PanelFans
        '
        Me.PanelFans.AutoScroll = True
        Me.PanelFans.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelFans.Location = New System.Drawing.Point(0, 0)
        Me.PanelFans.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelFans.Name = "PanelFans"
        Me.PanelFans.Padding = New System.Windows.Forms.Padding(15)
        Me.PanelFans.Size = New System.Drawing.Size(923, 465)
        Me.PanelFans.TabIndex = 0
        '
        'PanelExchangers
        '
        Me.PanelExchangers.AutoScroll = True
        Me.PanelExchangers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelExchangers.Location = New System.Drawing.Point(0, 0)
        Me.PanelExchangers.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelExchangers.Name = "PanelExchangers"
        Me.PanelExchangers.Size = New System.Drawing.Size(923, 465)
        Me.PanelExchangers.TabIndex = 0
        '
        'FormAirSide
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(939, 556)
        Me.Controls.Add(Me.wizform)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(632, 352)
        Me.Name = "FormAirSide"
        Me.Text = "90.1 Airside Efficiency Tool"
        Me.wizPageFans.ResumeLayout(False)
        Me.wizPageExch.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wizform As EDSL.Controls.Wizard.WizardForm
    Friend WithEvents wizPageFans As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents wizPageExch As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents PanelFans As pnlFans
    Friend WithEvents PanelExchangers As pnlExch
End Class
