' Resets hover highlighting on this panel whenever the pointer leaves any of its reference, status
' and detail labels or check boxes.
Imports UKBRData
Imports System.Collections.ObjectModel

Partial Public Class pnlGeneration
    Inherits System.Windows.Forms.UserControl

    Private Sub lblRef_MouseLeave(sender As Object, e As EventArgs) Handles lblRef.MouseLeave, lblNot.MouseLeave, lblAct.MouseLeave, lblBuilding.MouseLeave, lblGenTBD.MouseLeave, lblSimTBD.MouseLeave, lblGenTPD.MouseLeave, lblSimTPD.MouseLeave, lblRetRes.MouseLeave, lblGenDoc.MouseLeave, chkRefSimSys.MouseLeave, chkRefSimTbd.MouseLeave, chkRefGenSys.MouseLeave, chkRefGenTbd.MouseLeave, chkRefGenDoc.MouseLeave, chkRefRes.MouseLeave, chkNotSimSys.MouseLeave, chkNotSimTbd.MouseLeave, chkNotGenSys.MouseLeave, chkNotGenTbd.MouseLeave, chkNotGenDoc.MouseLeave, chkNotRes.MouseLeave, chkActSimSys.MouseLeave, chkActSimTbd.MouseLeave, chkActGenSys.MouseLeave, chkActGenTbd.MouseLeave, chkActGenDoc.MouseLeave, chkActRes.MouseLeave
        Try
            ' A CheckBox sender fails this conversion to Label, and the Catch swallows the error,
            ' so only label senders get their colours reset.
            Dim lbl As Label = sender
            lbl.BackColor = SystemColors.Window
            lbl.ForeColor = SystemColors.ControlText
        Catch ex As Exception
            ' Ignore
        End Try

        ' Runs for every sender, including those that failed the cast, calling DoHighlight(False)
        ' on each item in chkDetails rather than just the one related to the sender.
        For Each detail In chkDetails
            detail.DoHighlight(False)
        Next

    End Sub

End Class
