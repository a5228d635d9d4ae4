''' <summary>
''' Progress dialog for an IDF import whose Cancel button asks for confirmation before calling
''' UserForcedExit.
''' </summary>
Public Class ProgressForm

    Private Sub ProgressForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = FmtStr("LBL_IDFImportInProgress")
        Button1.Text = FmtStr("LBL_Cancel")
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Only a Yes answer exits; No leaves the import running.
        If CStr(MsgBox(FmtStr("STR_ConfirmCancelConvertPressNo"), vbQuestion + vbYesNo, FmtStr("LBL_IDFConversionWizard"))) = vbYes Then
            Call UserForcedExit(Nothing)
        End If
    End Sub

End Class
