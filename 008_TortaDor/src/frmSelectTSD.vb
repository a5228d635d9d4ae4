''' <summary>
''' Lets the user pick one TBD path from the open TPD document's energy centre before the main tool
''' continues. On load it probes GetTSDData from index 1 until it returns Nothing, then lists each
''' entry's TBDPath. Continue stores the selection in frmMain.fpathTBD and returns OK; any other
''' user close shuts down and disposes frmMain.
''' </summary>
Public Class frmSelectTSD

    Private tpdCount As Integer = 1
    Private curTSDdata As TPD.TSDData

    Public Sub New()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.StartPosition = FormStartPosition.CenterScreen

    End Sub

    Public Sub userClose(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close by the user (not Continue) shuts the main tool down.
        If e.CloseReason = CloseReason.UserClosing AndAlso Not IsDisposed AndAlso DialogResult <> DialogResult.OK Then
            frmMain.closeAll()
            frmMain.Dispose()
        End If
    End Sub

    Private Sub frmSelectTSD_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' last moment check...
        If frmMain.tpdDocument Is Nothing Then
            Dispose()
            Return
        End If

        ' Fill list with options
        While CType(CType(frmMain.tpdDocument, TPD.ITPD).EnergyCentre, TPD.IEnergyCentre).GetTSDData(tpdCount) IsNot Nothing
            tpdCount += 1
        End While

        ' The probe loop ends one past the last valid index: three entries leave tpdCount at 4, so
        ' this makes it 3; no entries give 0 and skip the fill loop.
        tpdCount -= 1
        For i As Integer = 1 To tpdCount
            curTSDdata = CType(CType(frmMain.tpdDocument, TPD.ITPD).EnergyCentre, TPD.IEnergyCentre).GetTSDData(i)
            lbxTSDs.Items.Add(curTSDdata.TBDPath)
        Next

        If lbxTSDs.Items.Count > 0 Then
            lbxTSDs.SelectedIndex = 0
        End If

    End Sub

    Private Sub btnContinue_Click(sender As Object, e As EventArgs) Handles btnContinue.Click
        ' Setting DialogResult closes the form, and userClose then sees OK and leaves frmMain
        ' running.
        frmMain.fpathTBD = CStr(lbxTSDs.SelectedItem)
        DialogResult = DialogResult.OK
    End Sub
End Class
