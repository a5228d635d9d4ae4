''' <summary>The chiller profile editor as the cooling circuit page opens it.</summary>
Public Class ChillerProfileEditorTests

    ''' <summary>A chiller selected and then removed is no longer the selection: the selected panel is disabled
    ''' and Add point leaves the removed chiller as it was.</summary>
    <Fact>
    Public Sub ChillerEditor_RemovedChillerIsNoLongerEdited()
        Dim project As New Model()
        Dim chiller As New compChiller(New BaseCircuit(project.Plantroom))
        Dim second As New compChillerProfile(chiller)
        second.Capacity = 0
        chiller.ChillerProfiles.Add(second)
        Dim panelEnabled As Boolean = True
        RunModal(New frmChillerProfileEditor(chiller.Profiles.Project, chiller.Profiles.profiles),
            Sub(f)
                Dim tree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(f, "_tvwBoilers")
                tree.SelectedNode = tree.Root.Children(1)
                Click(f, "btnRemove")
                panelEnabled = Field(Of GroupBox)(f, "_grpSelected").Enabled
                Click(f, "btnPtAdd")
                Click(f, "btnOK")
            End Sub)
        Assert.False(panelEnabled)
        Assert.Equal(2, second.EfficiencyProfile.Count)
        Assert.Equal(1, chiller.ChillerProfiles.Count)
    End Sub
End Class
