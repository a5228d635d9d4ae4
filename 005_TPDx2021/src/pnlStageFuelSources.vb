<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class pnlStageFuelSources
    Inherits pnlBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The fields below are not declared WithEvents, so no Handles clause can bind to events on
    ''' them. Any handler for these objects has to be attached with AddHandler.
    ''' </summary>
    Private TheProject As Model

    ''' <summary>
    ''' This field is typed as the same tree view class as both trees on the panel. Code that reads
    ''' it must allow for Nothing whenever no value has been assigned.
    ''' </summary>
    Private dragSource As EDSL.Controls.Tree.TreeViewAdv

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base class Dispose always runs, even if disposing the
        ' component container throws, so the base control's handle and resources are still
        ' released.
        Try
            ' When disposing is False the call comes from the finalizer, and other managed objects
            ' must not be touched then. The container is Nothing if the designer never created
            ' one.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
