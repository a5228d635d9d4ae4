' Declares the designer-maintained half of a partial Form for a wizard. It holds text boxes,
' labels, two list views with column headers, two wizard pages, a context menu with items and
' separators, a tree view with columns and node controls, buttons, six check boxes and a
' pnlGeneration panel, followed by an Integer and a Project field that any part of the class can
' use. The Imports here apply to this file only, so the other part of the partial class needs its
' own.
Imports UKBRData
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Everything in this region is maintained by the Windows Forms designer and is rewritten when
    ''' the form is saved in the designer, so hand edits here can be lost. Every control is
    ''' WithEvents, so a handler in the other part of this partial class can bind to it with
    ''' Handles. Renaming or removing a field breaks each Handles clause that names it at compile
    ''' time.
    ''' </summary>
    Friend WithEvents txtNCMVersion As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Friend access lets any code in the same assembly read or replace these controls, not only
    ''' this form.
    ''' </summary>
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    ''' <summary>
    ''' Each ListViewItem's subitems line up with the Columns collection by index, so the first
    ''' subitem fills column 0 and the second fills column 1.
    ''' </summary>
    Friend WithEvents lvwUValues As System.Windows.Forms.ListView
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblStep4Label3 As System.Windows.Forms.Label
    Friend WithEvents lblStep4Label2 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents WizardPageBase7 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents WizardPageBase8 As EDSL.Controls.Wizard.WizardPageBase
    Friend WithEvents btnConOpenDlg As System.Windows.Forms.Button
    Friend WithEvents txtConDatabasePath As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    ''' <summary>
    ''' pnlGeneration is written without a namespace, so it must resolve from the project's root
    ''' namespace or from one of the imports above.
    ''' </summary>
    Friend WithEvents PnlGeneration1 As pnlGeneration
    ''' <summary>
    ''' A ContextMenuStrip only appears when it is assigned to a control's ContextMenuStrip property
    ''' or opened with Show.
    ''' </summary>
    Friend WithEvents ContextMenuBE As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuBEWalls As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBECurtainWall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBEWin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBEFloors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBERoof As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBERooflights As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBERoofWin As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A ToolStripSeparator only draws a divider and raises no Click, so a handler can never be
    ''' attached to it usefully.
    ''' </summary>
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBEIntWalls As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBEIntWin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBEIntFloors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBEPedDoors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBEDisplayWin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBEVehAccDoors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBEHUEDoors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuBEUnassigned As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvwUValuesIreland As System.Windows.Forms.ListView
    ''' <summary>
    ''' The declarations do not tie these headers to lvwUValues or lvwUValuesIreland, since each
    ''' list view's Columns collection decides which headers it owns, and a header belongs to at
    ''' most one list view at a time.
    ''' </summary>
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents NodeTextBox1 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents TreeColumn1 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TreeColumn2 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TreeColumn3 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TreeColumn4 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TreeColumn5 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TreeColumn6 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TreeColumn7 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tvwHVACSetups As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcHVACName As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcHVACSys As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents tcHVACDesc As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents flpButtons As System.Windows.Forms.FlowLayoutPanel
    ''' <summary>
    ''' A button whose Enabled is False raises no Click from the mouse or from PerformClick, so
    ''' disabling these buttons is enough to block their handlers.
    ''' </summary>
    Friend WithEvents btnHVACAdd As System.Windows.Forms.Button
    Friend WithEvents btnHVACCopy As System.Windows.Forms.Button
    Friend WithEvents btnHVACDel As System.Windows.Forms.Button
    Friend WithEvents nodHVACName As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodHVACCount As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodHVACDesc As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodActive As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents chkAlt6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlt5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlt4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlt3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlt2 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Declaration order has no effect on layout, so listing chkAlt6 down to chkAlt1 changes
    ''' nothing, because tab order comes from TabIndex and stacking from each control's position in
    ''' its parent's Controls collection.
    ''' </summary>
    Friend WithEvents chkAlt1 As System.Windows.Forms.CheckBox
#End Region

    ''' <summary>
    ''' Also starts at 0 until assigned, so a read before the first assignment sees index 0 rather
    ''' than an "unset" marker.
    ''' </summary>
    Private SubsetIndex As Integer
    ''' <summary>
    ''' This is Nothing until assigned, so any member access before then throws
    ''' NullReferenceException.
    ''' </summary>
    Private tmpProj As Project
End Class
