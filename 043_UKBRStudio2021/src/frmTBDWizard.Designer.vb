Partial Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Private WithEvents UValueThread As New System.ComponentModel.BackgroundWorker


    Dim lightingModelField As New EDSL.Controls.Tree.TreeModel
    Dim lightingModelFilteredField As New EDSL.Controls.Tree.TreeModel

    Dim beModelField As New EDSL.Controls.Tree.TreeModel
    Dim dcModelField As New EDSL.Controls.Tree.TreeModel
    Dim sourceTBDModelField As New EDSL.Controls.Tree.TreeModel
    Dim bruklHeatingModelField As New EDSL.Controls.Tree.TreeModel

    Dim rbModelField As New EDSL.Controls.Tree.TreeModel

    Dim infModelField As New EDSL.Controls.Tree.TreeModel
    Dim hvacModelField As New EDSL.Controls.Tree.TreeModel


    Dim lightingSetupField As New EDSL.Controls.Tree.TreeModel

    Dim pnlLighting As New pnlLightEdit(Me)
    Dim pnlInfiltration As New pnlInfEdit(Me)

    Dim sortColumn As Integer = -1

End Class
