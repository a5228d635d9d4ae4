' Main form that declares a tree-column view, an import wizard with welcome, panel-hosting and
' final pages, and a background worker, plus state for an import run. The constructor builds the
' designer layout, and Dispose releases the designer container before the base form.
Imports EDSL.Controls.Wizard
Imports EDSL.Controls.Tree.NodeControls
Imports EDSL.Controls.Tree
Imports TPD
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Controls"
    ''' <summary>
    ''' WithEvents lets handlers in other parts of this partial class attach to these controls
    ''' through Handles clauses.
    ''' </summary>
    Friend WithEvents tcManufacturer As TreeColumn
    Friend WithEvents tcDXCoil As TreeColumn
    Friend WithEvents tcSize As TreeColumn
    Friend WithEvents nManu As NodeTextBox
    Friend WithEvents nDXCoilName As NodeTextBox
    Friend WithEvents nSize As NodeTextBox
    Friend WithEvents nManufacturerIcon As NodeIcon
    Friend WithEvents nManuLogo As NodeIcon
    Friend WithEvents wzdImport As WizardForm
    Friend WithEvents wzdPagePlant As WizardPageBase
    Friend WithEvents wzdPageAir As WizardPageBase
    Friend WithEvents PnlPlantSide As pnlPlantSide
    Friend WithEvents PnlAirSide As pnlAirSide
    Friend WithEvents wzdWelcome As WizardWelcomePage
    Friend WithEvents wzdFinish As WizardFinalPage
    Friend WithEvents wzdPageDatabasePath As WizardPageBase
    Friend WithEvents PnlDatabasePath As pnlDatabasePath
    Friend WithEvents wzdPageBoilers As WizardPageBase
    Friend WithEvents PnlBoilers As pnlBoilers
    ''' <summary>
    ''' Runs work off the UI thread and reports back through its events.
    ''' </summary>
    Friend WithEvents bgwImport As BackgroundWorker
    Friend WithEvents wzdPageExchangers As WizardPageBase
    Friend WithEvents PnlExchangers1 As pnlExchangers
    Friend WithEvents wzdPageChilledBeams As WizardPageBase
    Friend WithEvents PnlChilledBeams1 As pnlChilledBeams
#End Region
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager
    Private infoImport As ImportInfo
    ''' <summary>
    ''' Created along with the form, so it is not Nothing unless reassigned.
    ''' </summary>
    Private strDebugMessages As New List(Of String)
    Private DlgProgress As dlgProgress

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is False on the finalizer path, where managed components must not be
            ' touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally makes the base form dispose even if releasing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

End Class
