Imports NPOData
Imports CYDAFEN.Controls.Tree
Imports CYDAFEN.Controls.Tree.NodeControls
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmLightingWzd
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is released only on the explicit disposal pass. It is skipped when
            ' disposing is False, because other managed objects may already be finalized then.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Dispose call sits in Finally so the form's own resources are still released
            ' even if disposing the component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind handlers to these fields. Assigning a new instance
    ''' moves the handlers onto that instance.
    ''' </summary>
    Friend WithEvents wzdLighting As CYDAFEN.Controls.Wizard.WizardForm
    Friend WithEvents WizardWelcomePage1 As CYDAFEN.Controls.Wizard.WizardWelcomePage
    Friend WithEvents WizardPageBase1 As CYDAFEN.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardPageBase2 As CYDAFEN.Controls.Wizard.WizardPageBase
    Friend WithEvents rbnBuildingArea As RadioButton
    Friend WithEvents rbnSpaceBySpace As RadioButton
    Friend WithEvents tvaZones As CYDAFEN.Controls.Tree.TreeViewAdv
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents cmbBuildingType As ComboBox
    Friend WithEvents WizardPageBase3 As CYDAFEN.Controls.Wizard.WizardPageBase
    Friend WithEvents lstOutput As ListView
    Friend WithEvents colTask As ColumnHeader
    Friend WithEvents btnRun As Button
    Friend WithEvents mnuLightedArea As ContextMenuStrip
    Friend WithEvents miSetLighted As ToolStripMenuItem
    Friend WithEvents miSetUnlighted As ToolStripMenuItem
    Friend WithEvents mnuSpaceType As ContextMenuStrip
    Friend WithEvents imgIcons As ImageList
    Friend WithEvents tcName As CYDAFEN.Controls.Tree.TreeColumn
    Friend WithEvents tcType As CYDAFEN.Controls.Tree.TreeColumn
    Friend WithEvents tcLighted As CYDAFEN.Controls.Tree.TreeColumn
    Friend WithEvents nodIcon As CYDAFEN.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nodName As CYDAFEN.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodType As CYDAFEN.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodLighted As CYDAFEN.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents chkProRata As CheckBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents bgw As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgwImport As System.ComponentModel.BackgroundWorker
    Friend WithEvents WizardPageBase4 As CYDAFEN.Controls.Wizard.WizardPageBase
    Friend WithEvents txtProg As Label
    Friend WithEvents prgLoading As ProgressBar
    Friend WithEvents txtTBDFile As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents tcRCH As CYDAFEN.Controls.Tree.TreeColumn
    Friend WithEvents tcRCRExceeded As CYDAFEN.Controls.Tree.TreeColumn
    Friend WithEvents nodRCH As CYDAFEN.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcRCRCalc As CYDAFEN.Controls.Tree.TreeColumn
    Friend WithEvents tcRCRLimit As CYDAFEN.Controls.Tree.TreeColumn
    Friend WithEvents nodRCR As CYDAFEN.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodRCRLimit As CYDAFEN.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodRCRExceeded As CYDAFEN.Controls.Tree.NodeControls.NodeComboBox
    Friend WithEvents tcAtriumHeight As CYDAFEN.Controls.Tree.TreeColumn
    Friend WithEvents nodAtriumHeight As CYDAFEN.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbRegulation As ComboBox
    Friend WithEvents tcOSFlag As CYDAFEN.Controls.Tree.TreeColumn
    Friend WithEvents nodOSFlag As CYDAFEN.Controls.Tree.NodeControls.NodeCheckBox

    Public inFile As FileDetails

End Class
