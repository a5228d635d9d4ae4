' Handles the main window's events. Choosing a climate zone, energy option or building application
' writes that setting onto myJ2Building and refreshes the results. A grid edit recomputes an
' element's shading ratio. Dragging zones in the storey tree moves them between storeys, changing
' the model and the tree nodes together so each zone stays under the node of its Storey.
Imports EDSL.Controls.Tree

Public Class frmMain

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        myMainForm = Me
        ' RunMain comes before the combo selections because setting SelectedIndex raises the
        ' handlers below, which dereference myJ2Building.
        RunMain()
        ' Going from no selection to index 0 raises SelectedIndexChanged, so the energy option and
        ' application take the first entry and RefreshAll runs once for each. ComboBox1 is not set
        ' here, so ClimateZone keeps its default until one is chosen.
        ComboBox2.SelectedIndex = 0
        ComboBox3.SelectedIndex = 0
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        myJ2Building.ClimateZone = StringToEnumClimateZone(ComboBox1.Text)
        RefreshAll()
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        myJ2Building.EnergyOption = StringToEnumEnergyOption(ComboBox2.Text)
        RefreshAll()
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        myJ2Building.BuildingApplication = StringToEnumBuildingApplication(ComboBox3.Text)
        RefreshAll()
    End Sub

    Private Sub btnAddStorey_Click(sender As Object, e As EventArgs) Handles btnAddStorey.Click
        AddStorey()
    End Sub

    Private Sub btnRemoveStorey_Click(sender As Object, e As EventArgs) Handles btnRemoveStorey.Click
        ButtonRemove()
    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        DoExport()
    End Sub

    ''' <summary>An edited height or shade P gives the element its new P/H; every edit updates the results.</summary>
    Private Sub DataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        ' A negative row index names no data row, so there is no bound element to update.
        If e.RowIndex < 0 Then Exit Sub
        With CType(DataGridView1.Rows(e.RowIndex).DataBoundItem, clsJ2GlassBE)
            ' This is recomputed for an edit to any cell in the row, not only P or height. For
            ' example, P 1.2 over height 2.4 gives 0.5.
            .ShadingPoverH = .ShadingP / .HeightCurrent
        End With
        RefreshAll()
    End Sub

    Private Sub tvaStoreys_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvaStoreys.ItemDrag
        tvaStoreys.DoDragDropSelectedNodes(DragDropEffects.Move)
    End Sub

    Private Sub tvaStoreys_DragOver(sender As Object, e As DragEventArgs) Handles tvaStoreys.DragOver
        If e.Data.GetDataPresent(GetType(TreeNodeAdv())) AndAlso tvaStoreys.DropPosition.Node IsNot Nothing Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>Zones dropped on a storey, or on one of its zones, move to that storey.</summary>
    Private Sub tvaStoreys_DragDrop(sender As Object, e As DragEventArgs) Handles tvaStoreys.DragDrop
        If tvaStoreys.DropPosition.Node Is Nothing Then Exit Sub
        Dim target As Node = CType(tvaStoreys.DropPosition.Node.Tag, Node)
        ' A drop on a zone node is redirected to the storey node above it.
        If TypeOf target Is StZoneNode Then target = target.Parent
        Dim targetStorey As clsJ2Storey = CType(target.Tag, clsJ2Storey)

        For Each item As TreeNodeAdv In CType(e.Data.GetData(GetType(TreeNodeAdv())), TreeNodeAdv())
            ' Only zone nodes move, and any dragged storey node is skipped. The storey a zone
            ' leaves has its level recalculated at once.
            If TypeOf item.Tag Is StZoneNode Then
                Dim zoneNode As StZoneNode = CType(item.Tag, StZoneNode)
                Dim myZone As clsJ2Zone = CType(zoneNode.Tag, clsJ2Zone)
                Dim oldStorey As clsJ2Storey = myZone.Storey
                oldStorey.RemoveZone(myZone)
                targetStorey.AddZone(myZone)
                zoneNode.Parent.Nodes.Remove(zoneNode)
                target.Nodes.Add(zoneNode)
                oldStorey.CalculateLevel()
            End If
        Next
        ' This runs once after all the moves, since the target storey may gain several zones.
        targetStorey.CalculateLevel()

        UpdateElements()
    End Sub

End Class
