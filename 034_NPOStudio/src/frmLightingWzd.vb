' Declares the designer-managed half of the lighting wizard form: the controls for its wizard
' pages, a zone tree with several columns, an output list, a run button and loading progress, plus
' disposal of the designer's component container. Every control field is declared WithEvents, so
' Handles clauses anywhere in the partial class can bind to its events. Disposal releases the
' container first and then always falls through to the base form.
Imports NPOData
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmLightingWzd
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form is still disposed even if releasing the
        ' component container throws.
        Try
            ' When disposing is False the call comes from finalization, so managed objects are not
            ' touched; components stays Nothing if no container-owned components were ever added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields raise their events only while assigned, so replacing one of these
    ''' references detaches the old control's handlers and attaches the new one's.
    ''' </summary>
    Friend WithEvents wzdLighting As EDSL.Controls.Wizard.WizardForm
    Friend WithEvents WizardWelcomePage1 As EDSL.Controls.Wizard.WizardWelcomePage
    Friend WithEvents WizardPageBase1 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardPageBase2 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents rbnBuildingArea As RadioButton
    Friend WithEvents rbnSpaceBySpace As RadioButton
    Friend WithEvents tvaZones As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents cmbBuildingType As ComboBox
    Friend WithEvents WizardPageBase3 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents lstOutput As ListView
    Friend WithEvents colTask As ColumnHeader
    Friend WithEvents btnRun As Button
    Friend WithEvents mnuLightedArea As ContextMenuStrip
    Friend WithEvents miSetLighted As ToolStripMenuItem
    Friend WithEvents miSetUnlighted As ToolStripMenuItem
    Friend WithEvents mnuSpaceType As ContextMenuStrip
    Friend WithEvents imgIcons As ImageList
    Friend WithEvents tcName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcType As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcLighted As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodIcon As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents nodName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodType As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodLighted As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents chkProRata As CheckBox
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    ''' <summary>
    ''' Both BackgroundWorker instances run their DoWork off the UI thread, and report progress and
    ''' completion through the synchronization context of the thread that started them.
    ''' </summary>
    Friend WithEvents bgw As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgwImport As System.ComponentModel.BackgroundWorker
    Friend WithEvents WizardPageBase4 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents txtProg As Label
    Friend WithEvents prgLoading As ProgressBar
    Friend WithEvents txtTBDFile As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents tcRCH As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcRCRExceeded As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodRCH As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents tcRCRCalc As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcRCRLimit As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodRCR As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodRCRLimit As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodRCRExceeded As EDSL.Controls.Tree.NodeControls.NodeComboBox
    Friend WithEvents tcAtriumHeight As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodAtriumHeight As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbRegulation As ComboBox
    Friend WithEvents tcOSFlag As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodOSFlag As EDSL.Controls.Tree.NodeControls.NodeCheckBox

    ''' <summary>
    ''' This is a plain public field, not a control, so the designer does not create or dispose it
    ''' and it holds Nothing until some caller assigns it.
    ''' </summary>
    Public inFile As FileDetails

End Class
