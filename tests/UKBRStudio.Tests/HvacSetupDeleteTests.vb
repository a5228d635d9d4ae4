''' <summary>The HVAC setups page of the wizard: deleting a setup that is not the active one.</summary>
Public Class HvacSetupDeleteTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        If UKBRStudio.frmMain.myProject IsNot Nothing Then UKBRStudio.frmMain.myProject.CloseProject()
        UKBRStudio.frmMain.myProject = Nothing
    End Sub

    ''' <summary>The setup is copied twice, the second copy made active, and the first setup deleted: the second copy
    ''' stays active.</summary>
    <Fact>
    Public Sub DeletingAnotherSetup_KeepsTheActiveOne()
        Dim dir = TempDir()
        Dim f = NewProject(dir)
        Dim b = UKBRStudio.frmMain.myProject.Building
        b.TPDxSource = New TPDx.Model With {.Name = "Setup 1"} ' as the source TBD import makes it
        Dim wiz = Field(Of UKBRStudio.frmTBDWizard)(f, "UKBRWizField")
        Drive(Sub() wiz.InitialisePage(f.UKBRWizard.Pages(7))) ' the HVAC setups page
        Dim tree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(wiz, "_tvwHVACSetups")
        Dim click = Sub(name As String, node As Integer)
                        tree.SelectedNode = tree.AllNodes.ElementAt(node)
                        Drive(wiz, name, {Nothing, EventArgs.Empty})
                    End Sub
        click("btnHVACCopy_Click", 0)
        click("btnHVACCopy_Click", 0)
        Assert.Equal(3, b.TPDxSetups.Count)
        Dim copy = b.TPDxSetups(2)
        click("btnHVACAdd_Click", 2)
        Assert.Same(copy, b.TPDxSource)

        click("btnHVACDel_Click", 0)
        Assert.Equal(2, b.TPDxSetups.Count)
        Assert.Same(copy, b.TPDxSource)
    End Sub
End Class
