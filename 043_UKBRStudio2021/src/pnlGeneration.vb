Imports UKBRData2021

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class pnlGeneration
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chkRefGenDoc As CheckBox
    Friend WithEvents chkActSimTbd As CheckBox
    Friend WithEvents chkActSimSys As CheckBox
    Friend WithEvents chkActGenDoc As CheckBox
    Friend WithEvents chkNotGenTbd As CheckBox
    Friend WithEvents chkNotSimTbd As CheckBox
    Friend WithEvents chkNotGenSys As CheckBox
    Friend WithEvents chkNotSimSys As CheckBox
    Friend WithEvents chkNotGenDoc As CheckBox
    Friend WithEvents chkRefSimSys As CheckBox
    Friend WithEvents chkRefGenSys As CheckBox
    Friend WithEvents chkRefSimTbd As CheckBox
    Friend WithEvents chkRefGenTbd As CheckBox
    Friend WithEvents lblInvalidated As Label
    Friend WithEvents PictureBox6 As PictureBox
    Friend WithEvents lblNA As Label
    Friend WithEvents cmbSourceSets As ComboBox
    Friend WithEvents lblRetRes As Label
    Friend WithEvents chkActRes As CheckBox
    Friend WithEvents chkNotRes As CheckBox
    Friend WithEvents chkRefRes As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents PictureBox5 As PictureBox

    Private isRunning As Boolean
    Private numThreads As Integer
    Private NumRunningTasks As Integer
    Private rptGen As pnlReports

    ''' <summary>
    ''' Shared, so every pnlGeneration in the process reads and writes this one slot.
    ''' </summary>
    Private Shared InstanceField As pnlGeneration

    Public Event SimulationCompleteEvent As SimulationCompleteEventEventHandler

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base UserControl is always disposed, even if disposing the
        ' designer components throws.
        Try
            ' Components are released only on an explicit Dispose. The finalizer path passes False
            ' and must not touch other managed objects. The field stays Nothing when the designer
            ' created no components that need it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
