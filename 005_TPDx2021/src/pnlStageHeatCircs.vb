' Declares the designer-held half of a panel built on pnlBase: disposal of its component
' container, the WithEvents tool strip menu items and separators, a Model field and the tree a
' drag starts from.
Imports EDSL.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class pnlStageHeatCircs
    Inherits pnlBase

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the container throws, so
        ' base cleanup is never skipped.
        Try
            ' Managed components are released only on an explicit Dispose (disposing True), not
            ' during finalization; components is Nothing when the panel owns none.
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
    ''' WithEvents lets Handles clauses in the class bind to these items; assigning a new item to a
    ''' field moves those handlers to it. Names ending in 1 are separate items from their unnumbered
    ''' twins.
    ''' </summary>
    Friend WithEvents CHPHeatingDHWBackupBoilersToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents CHPHeatingDHWTankToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CHPHeatingDHWTankToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents TriGenerationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TriGenerationToolStripMenuItem1 As ToolStripMenuItem
	Friend WithEvents WaterCircuitsToolStripMenuItem As ToolStripMenuItem
	Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
	Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
	Friend WithEvents RefrigerantCircuitsToolStripMenuItem As ToolStripMenuItem
	Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
	Friend WithEvents BasicRefrigerantCircuitToolStripMenuItem As ToolStripMenuItem
	Friend WithEvents HeatingCircuitsToolStripMenuItem As ToolStripMenuItem
	Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
	Friend WithEvents RefrigerantCircuitsToolStripMenuItem1 As ToolStripMenuItem
	Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
	Friend WithEvents BasicRefrigerantCircuitToolStripMenuItem1 As ToolStripMenuItem
	Friend WithEvents HeatPumpCoolingTowersToolStripMenuItem As ToolStripMenuItem
	Friend WithEvents HeatPumpDryCoolersToolStripMenuItem As ToolStripMenuItem
	Friend WithEvents GroundSourceHeatPumpToolStripMenuItem As ToolStripMenuItem
	Friend WithEvents HeatPumpCoolingTowersToolStripMenuItem1 As ToolStripMenuItem
	Friend WithEvents HeatPumpDryCoolersToolStripMenuItem1 As ToolStripMenuItem
	Friend WithEvents GroundSourceHeatPumpToolStripMenuItem1 As ToolStripMenuItem
	Friend WithEvents HeatPumpSlinkyCoilToolStripMenuItem As ToolStripMenuItem
	Friend WithEvents HeatPumpSlinkyToolStripMenuItem As ToolStripMenuItem

	''' <summary>
	''' Dim at class level makes this a Private field, reachable from every partial part of this
	''' class but not from outside it.
	''' </summary>
	Dim TheProject As Model

	''' <summary>
	''' Used to indicate the currently dragging object in a TreeViewAdv (24/09/2018 - New WP5.26)
	''' </summary>
	''' <remarks></remarks>
	Private dragSource As Tree.TreeViewAdv

End Class
