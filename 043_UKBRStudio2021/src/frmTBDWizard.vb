' Declares the controls of a Windows Forms form as fields: text boxes, labels, check boxes, radio
' buttons, tool strip buttons, table layout panels, tree columns, node text boxes and an error
' provider. It also declares two plain form-level fields, an integer subset index and a project
' object.
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports UKBRData2021.UKBRConstants
Imports EDSL.Controls
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports Microsoft.Reporting.WinForms
Imports UKBRData2021
Imports TPDx2021

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each control field is declared WithEvents, so a Handles clause naming the field stays bound
    ''' to whatever control the field currently holds, and assigning a new control moves those
    ''' handlers to it.
    ''' </summary>
    Friend WithEvents txtAccreditationSchemeWeb As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtCertEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents lblEnglandEPCRating As System.Windows.Forms.Label
    Friend WithEvents lblPotentialCO2 As System.Windows.Forms.Label
    Friend WithEvents txtPotentialCO2 As System.Windows.Forms.TextBox
    Friend WithEvents txtEnglandEPCRating As System.Windows.Forms.TextBox
    Friend WithEvents cbEnglandEPCRating As System.Windows.Forms.CheckBox
    Friend WithEvents toolstripLightingControl As System.Windows.Forms.ToolStrip
    Friend WithEvents tsButtonLightingControlCollapse As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsButtonLightingControlExpand As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TableLayoutPanel7 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel9 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel10 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel11 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tlpENGEPC As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtLightingFilter As System.Windows.Forms.TextBox
    Friend WithEvents lblLightingFilter As System.Windows.Forms.Label
    Friend WithEvents tsButtonLightingExcelOutput As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsButtonLightingExcelInput As System.Windows.Forms.ToolStripButton
    Friend WithEvents NodeTextBox20 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeTextBox21 As EDSL.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents TreeColumn18 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents TreeColumn19 As EDSL.Controls.Tree.TreeColumn
    Friend WithEvents lblFoundationArea As System.Windows.Forms.Label
    Friend WithEvents txtFoundationArea As System.Windows.Forms.TextBox
    ''' <summary>
    ''' An ErrorProvider shows an error icon beside a control once SetError has given that control a
    ''' message, and clears the icon when the message is cleared.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents chkNatVentNoAperture As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblNumStoreys As System.Windows.Forms.Label
    Friend WithEvents txtNumStoreys As System.Windows.Forms.TextBox
    ''' <summary>
    ''' These two radio buttons clear each other when checked only if they share the same parent
    ''' container.
    ''' </summary>
    Friend WithEvents rbFoundationSpecify As System.Windows.Forms.RadioButton
    Friend WithEvents rbFoundationCalculate As System.Windows.Forms.RadioButton



    ''' <summary>
    ''' A class-level Dim makes this field private to the form, and it starts at 0 until it is set.
    ''' </summary>
    Dim SubsetIndex As Integer ' The SubsetIndex variable tells the object which subset of
    ' merged tbd files is to be used


    Dim tmpProj As UKBRData2021.Project
End Class
