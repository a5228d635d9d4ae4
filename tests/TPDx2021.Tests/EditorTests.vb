Imports System.Windows.Forms.Design
Imports TPDx2021

''' <summary>The CHP, PV and turbine profile editors as the property grid opens them (the UITypeEditor's
''' EditValue on the component's Profiles), driven as a user would.</summary>
Public Class EditorTests

    ''' <summary>The grid's editor service: shows the dialog modally and runs act on it once it is up.</summary>
    Private Class EditorService
        Implements IServiceProvider, IWindowsFormsEditorService
        Private ReadOnly act As Action(Of Form)
        Public ReadOnly Messages As New List(Of String)
        Public Sub New(act As Action(Of Form))
            Me.act = act
        End Sub
        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            Return If(serviceType Is GetType(IWindowsFormsEditorService), Me, Nothing)
        End Function
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub
        Public Sub DropDownControl(control As Control) Implements IWindowsFormsEditorService.DropDownControl
        End Sub
        Public Function ShowDialog(dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            Messages.AddRange(RunModal(dialog, act))
            Return dialog.DialogResult
        End Function
    End Class

    ''' <summary>Types text into the cell bound to prop of the row showing point.</summary>
    Private Shared Sub EditCell(f As Form, point As Object, prop As String, text As String)
        Dim tree = Field(Of EDSL.Controls.Tree.TreeViewAdv)(f, "_tvwEfficiency")
        Dim node = CType(tree.Model, EDSL.Controls.Tree.TreeModel).Nodes.First(Function(n) n.Tag Is point)
        CallByName(node, prop, CallType.Let, text)
    End Sub

    ''' <summary>The profile cleared, one point added (part load 0, 100 %), OK: the editor pads it out to 100 % part load.</summary>
    <Fact>
    Public Sub CHPEditor_ClearedAndAddedPoint_IsPaddedOnClosing()
        Dim project As New Model()
        Dim chp As New compCHP(New BaseCircuit(project.Plantroom))
        Dim svc As New EditorService(Sub(f)
                                         Click(f, "btnClear")
                                         Click(f, "btnAdd")
                                         Click(f, "btnOK")
                                     End Sub)
        Call New CHPEditor().EditValue(Nothing, svc, chp.Profiles)
        Assert.True(svc.Messages.Count = 0, String.Join(" | ", svc.Messages))
        Assert.Equal({"0:100", "100:100"}, chp.EfficiencyProfile.Select(Function(p) p.X & ":" & p.Y))
    End Sub

    ''' <summary>A point added (0 W/m², 0 %) is refused on closing; set to 250 W/m² at 15 % it is kept, in order.</summary>
    <Fact>
    Public Sub PVEditor_AddedPointIsCheckedThenKeptInOrder()
        Dim project As New Model()
        Dim panel As New PVPanel(project.Plantroom)
        Dim added As PVPoint = Nothing
        Dim svc As New EditorService(Sub(f)
                                         Click(f, "btnAdd")
                                         added = panel.EfficiencyProfile.First(Function(p) p.Y = 0)
                                         Click(f, "btnOK")
                                         EditCell(f, added, "Efficiency", "15")
                                         EditCell(f, added, "Irradiance", "250")
                                         Click(f, "btnOK")
                                     End Sub)
        Call New PVEditor().EditValue(Nothing, svc, panel.Profiles)
        Assert.Equal({RM.GetString("LBL_EfficiencyMustBeGreaterThan0PC")}, svc.Messages)
        Assert.Equal({"0:20", "250:15", "500:20", "1000:20"}, panel.EfficiencyProfile.Select(Function(p) p.X & ":" & p.Y))
    End Sub

    ''' <summary>A point added at wind speed 0 duplicates the first and is refused on closing; moved to 12 m/s it is kept.</summary>
    <Fact>
    Public Sub TurbineEditor_DuplicateSpeedIsRefusedThenKept()
        Dim project As New Model()
        Dim turbine As New Turbine(project.Plantroom)
        Dim count = turbine.EfficiencyProfile.Count
        Dim added As TurbinePoint = Nothing
        Dim svc As New EditorService(Sub(f)
                                         Dim before = turbine.EfficiencyProfile.ToList()
                                         Click(f, "btnAdd")
                                         added = turbine.EfficiencyProfile.Except(before).Single()
                                         Click(f, "btnOK")
                                         EditCell(f, added, "WindSpeed", "12")
                                         Click(f, "btnOK")
                                     End Sub)
        Call New TurbineEditor().EditValue(Nothing, svc, turbine.Profiles)
        Assert.Equal({RM.GetString("LBL_CannotHaveTwoPointsAtTheSameWindSpeed")}, svc.Messages)
        Assert.Equal(count + 1, turbine.EfficiencyProfile.Count)
        Assert.Same(added, turbine.EfficiencyProfile.Last())
        Assert.Equal(12.0, added.X)
    End Sub
End Class
