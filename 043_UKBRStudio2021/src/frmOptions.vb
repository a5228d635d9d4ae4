Imports System.Windows

Public Class frmOptions


    Private Sub frmOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Missing registry values default to False, so a first run shows SBEM for fans. Index 0 is
        ' DSM and index 1 is SBEM, matching the designer item order.
        Dim fanChanged As Boolean = CBool(Application.UserAppDataRegistry.GetValue("FanCalc", False))
        Dim pumpChanged As Boolean = CBool(Application.UserAppDataRegistry.GetValue("PumpCalc", False))
        If fanChanged Then
            cmbFan.SelectedIndex = 0
        Else
            cmbFan.SelectedIndex = 1
        End If
        ' Pumps always show SBEM; the box is disabled in the designer.
        cmbPump.SelectedIndex = 1

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim fanChanged As Boolean
        Dim pumpChanged As Boolean
        ' True is stored only when DSM (index 0) is picked, and frmOptions_Load reads it back.
        If cmbFan.SelectedIndex = 0 Then
            fanChanged = True
        Else
            fanChanged = False
        End If
        pumpChanged = False
        Application.UserAppDataRegistry.SetValue("FanCalc", fanChanged)
        Application.UserAppDataRegistry.SetValue("PumpCalc", pumpChanged)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
