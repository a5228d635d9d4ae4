' Holds the control fields and disposal logic for the application's main window, declared as a
' partial class marked with the DesignerGenerated attribute. Each control is a WithEvents field,
' so any method of the class can attach to its events through a Handles clause instead of wiring
' handlers by hand. The menus, tool strips, tree view, message box and dialogs declared here are
' Friend, so code in the same assembly can reach them. The components container owns non-visual
' components and is released in Dispose together with the form. The public myProject field is the
' one piece of non-control state, typed from the imported NPOData namespace.
Imports NPOData
Imports EDSL.Controls.Tree
Imports System.Resources

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form's disposal still runs even if disposing the
        ' component container throws.
        Try
            ' The disposing flag is False when the call comes from finalization, and other managed
            ' objects must not be touched then. The Nothing check covers the case where no
            ' component was ever added to the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Form.Dispose releases the window handle and disposes the child controls, so the
            ' controls below need no separate disposal here.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Menu items from here down are WithEvents, so a menu command only takes effect once some
    ''' method of the class handles its Click event.
    ''' </summary>
    Friend WithEvents msMain As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The open and save dialogs are kept as fields so one instance of each is reused instead of
    ''' building a dialog on every call.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The image list is a non-visual component, which is the kind of object the components
    ''' container disposes.
    ''' </summary>
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    ''' <summary>
    ''' NodeIcon1, NodeTextBox2 and TreeColumn1 are separate from the node controls and column used
    ''' by tvaProject below. Check which tree they are attached to before reusing them.
    ''' </summary>
    Friend WithEvents NodeIcon1 As EDSL.Controls.Tree.NodeControls.NodeIcon
    Friend WithEvents NodeTextBox2 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents TreeColumn1 As EDSL.Controls.Tree.TreeColumn
    ''' <summary>
    ''' Project tree built from the imported EDSL tree library. tcProject supplies its column, and
    ''' nodIcon and nodProject draw each node's icon and text.
    ''' </summary>
    Friend WithEvents tvaProject As EDSL.Controls.Tree.TreeViewAdv
    Friend WithEvents tcProject As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents nodIcon As EDSL.Controls.Tree.NodeControls.NodeStateIcon
    Friend WithEvents nodProject As EDSL.Controls.Tree.NodeControls.NodeTextBox
    ''' <summary>
    ''' Context menu whose add and remove items match the tsAdd and tsDelete toolbar buttons.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CreateBaselineBuildingWizardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AdjustBaselineLightingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BatchSimulateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UseForBaselineSystemsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BatchSimulateSystemsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GenerateDocumentationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetProjectDetailsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ToolStripContainer docks tsMain and ToolStrip1 around its content panel, which holds
    ''' spltMain.
    ''' </summary>
    Friend WithEvents tscMain As System.Windows.Forms.ToolStripContainer
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents spltMain As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DocumentationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LaunchTasSystemsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsTas3d As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsTbd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsDetes As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBLBuild As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsLight As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsTBDSim As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSys As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBLSys As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsTPDSim As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDoc As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsTcr As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsTcd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsTic As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsGaldavia As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsTsd As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' tlpContent lays out the main content area together with the messages group box.
    ''' </summary>
    Friend WithEvents tlpContent As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpMessages As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Text box for messages written at run time. Because it is a Friend field, other code in the
    ''' assembly can write to it directly.
    ''' </summary>
    Friend WithEvents txtMessages As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyFreshAirRatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateAllLuaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsLEEDSpreadsheet As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator

    ''' <summary>
    ''' Public and mutable, so any code holding the form can replace the project. It stays Nothing
    ''' until something assigns it, so code that reads it must check for Nothing first.
    ''' </summary>
    Public myProject As Project

    ' Booleans for setting up whether the user is generating a TPD or TBD for the
    ' baseline building generation.

End Class
