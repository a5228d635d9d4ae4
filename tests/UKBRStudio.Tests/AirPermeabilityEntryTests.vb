''' <summary>The air permeability page: an entry that is not a number.</summary>
Public Class AirPermeabilityEntryTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        If UKBRStudio.frmMain.myProject IsNot Nothing Then UKBRStudio.frmMain.myProject.CloseProject()
        UKBRStudio.frmMain.myProject = Nothing
    End Sub

    ''' <summary>Apply with "5,o" typed in the box says it must be a number and keeps the stored value.</summary>
    <Fact>
    Public Sub Apply_WithATypo_SaysItMustBeANumber()
        Dim dir = TempDir()
        Dim f = NewProject(dir)
        Dim w As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True}
        Assert.True(UKBRStudio.frmMain.myProject.Building.LoadSourceSet(NewSourceTbd(dir), False, w))
        Dim ss = UKBRStudio.frmMain.myProject.Building.SourceSets(0)
        Dim before = ss.AirPermeability
        Dim pages = Field(Of ListView)(f, "_lstPages")
        Dim shown = pages.Handle
        Drive(Sub()
                  pages.SelectedItems.Clear()
                  pages.Items(2).Selected = True
              End Sub)
        Dim wiz = Field(Of Object)(f, "UKBRWizField")
        Dim tree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(wiz, "_tvaInfiltration")
        Drive(Sub() tree.SelectedNode = tree.AllNodes.First(Function(n) n.Tag.GetType().Name = "SourceSetBuildingNode"))
        Dim pnl = Field(Of UKBRStudio.pnlInfEdit)(wiz, "pnlInfiltration")
        Field(Of TextBox)(pnl, "_txtAirPerm").Text = "5,o"

        Dim msgs As New List(Of String)
        Drive(pnl, "btnChanges_Click", {Nothing, EventArgs.Empty}, messages:=msgs)
        Assert.Contains(msgs, Function(m) m.Contains("Air permeability must be a number."))
        Assert.Equal(before, ss.AirPermeability)
        pnl.Changed = False ' the typo is discarded, as a No to the wizard's leave-page question would, so the shared main form's next test is not asked
    End Sub
End Class
