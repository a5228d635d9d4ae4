''' <summary>The CHP profile editor when its OK is refused.</summary>
Public Class CHPEditorRefusedCloseTests

    ''' <summary>Types text into the cell bound to prop of the row showing point.</summary>
    Private Shared Sub EditCell(f As Form, point As Object, prop As String, text As String)
        Dim tree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(f, "_tvwEfficiency")
        Dim node = CType(tree.Model, EDSL.Controls.Tree.TreeModel).Nodes.First(Function(n) n.Tag Is point)
        CallByName(node, prop, CallType.Let, text)
    End Sub

    ''' <summary>A CHP point at 20 % part load with 0 % efficiency is refused on OK; the profile stays as entered,
    ''' without end points padded in from the refused value.</summary>
    <Fact>
    Public Sub CHPEditor_RefusedCloseLeavesTheProfileAsEntered()
        Dim project As New Model()
        Dim chp As New compCHP(New BaseCircuit(project.Plantroom))
        Dim refused As String() = Nothing
        Dim messages = RunModal(New frmCHPEditor(chp.Profiles.profiles),
            Sub(f)
                Click(f, "btnClear")
                Click(f, "btnAdd")
                Dim pt = chp.EfficiencyProfile.Single()
                EditCell(f, pt, "PartLoad", "20")
                EditCell(f, pt, "Efficiency", "0")
                Click(f, "btnOK")
                refused = chp.EfficiencyProfile.Select(Function(p) p.X & ":" & p.Y).ToArray()
                Click(f, "btnClear")
                Click(f, "btnAdd")
                Click(f, "btnOK")
            End Sub)
        Assert.Equal({RM.GetString("LBL_EfficiencyMustBeGreaterThan0")}, messages)
        Assert.Equal({"20:0"}, refused)
    End Sub
End Class
