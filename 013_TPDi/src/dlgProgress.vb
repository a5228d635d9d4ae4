' A progress dialog starts a BackgroundWorker supplied from outside when it loads and lets the
' user ask it to stop, so bgw must be assigned before the form is shown.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Resources
Imports System.Threading
Public Class dlgProgress
    Dim rm As ResourceManager = My.Resources.ResourceManager
    Public bgw As BackgroundWorker

    Private Sub btnAbort_Click(sender As Object, e As EventArgs) Handles btnAbort.Click
        ' This only requests cancellation: the worker must support progress reports and
        ' cancellation, and its own code decides when to stop, so the button stays disabled
        ' meanwhile.
        If MsgBox(rm.GetString("STR_AreYouSureYouWantToAbortBefore"), vbYesNo) = MsgBoxResult.Yes Then
            btnAbort.Enabled = False
            bgw.ReportProgress(pbProgress.Value, rm.GetString("LBL_PreparingToAbort"))
            bgw.CancelAsync()
        End If

    End Sub

    Private Sub dlgProgress_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The culture is set before any resource lookup so that GetString returns strings in the
        ' chosen language.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(tpdiGlobals.OurLanguage())
        btnAbort.Text = rm.GetString("LBL_Abort")
        Me.Text = rm.GetString("LBL_Progress")

        bgw.RunWorkerAsync()
    End Sub

End Class
