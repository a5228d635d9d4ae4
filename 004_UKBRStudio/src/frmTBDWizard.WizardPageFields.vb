' Holds the wizard control and six wizard page fields of the frmTBDWizard form, all declared
' WithEvents so the class's methods can handle their events through Handles clauses.
Imports System
Imports UKBRData
Imports System.Environment
Imports System.Math

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assigning a new instance to a WithEvents field moves any Handles-bound handlers onto that
    ''' instance.
    ''' </summary>
    Private WithEvents WizardForm1 As EDSL.Controls.Wizard.WizardForm
    Private WithEvents WizardPageBase1 As EDSL.Controls.Wizard.WizardPageBase
    Private WithEvents WizardPageBase2 As EDSL.Controls.Wizard.WizardPageBase
    Private WithEvents WizardPageBase3 As EDSL.Controls.Wizard.WizardPageBase
    Private WithEvents WizardPageBase4 As EDSL.Controls.Wizard.WizardPageBase
    Private WithEvents WizardPageBase5 As EDSL.Controls.Wizard.WizardPageBase
    Private WithEvents WizardPageBase6 As EDSL.Controls.Wizard.WizardPageBase
End Class
