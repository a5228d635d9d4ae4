' Reorders the lighting zones shown in the tvaLighting tree when a column header is clicked,
' sorting the underlying model nodes by the property shown in that column. Depending on
' cmbZGTFilter, either the flat list of zones under lightingModelField is sorted, or each group
' two levels down the tree has its own child zones sorted separately. The column's SortOrder
' decides the direction: None and Ascending sort ascending, and Descending sorts descending. After
' sorting, the SortOrder is flipped so the next click reverses the order. Nodes are reordered by
' removing and re-appending each model node in the new order, and then the tree is redrawn.
Imports EDSL.Controls.Tree
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports UKBRStudio.UKBRDataModel
Imports TPDCOMLib
Imports TBDCOMLib
Imports UKBRStudio.MathFunctions
Imports UKBRStudio.HelperFunctions
Imports UKBRStudio.FileOperations
Imports UKBRStudio.ModelOperations
Imports System.Runtime.InteropServices.Marshal

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps the clicked column index, 0 to 12, to one LightingZoneNode property used as the sort
    ''' key. The same index-to-property table appears four times below: flat ascending, flat
    ''' descending, grouped ascending and grouped descending. Adding or moving a column means
    ''' editing all four.
    ''' </summary>
    Private Sub tvaLighting_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvaLighting.ColumnClicked
        ' Any exception in the handler is swallowed by the empty Catch at the end, such as a child
        ' that is not a LightingZoneNode failing the CType cast. The click then has no further
        ' effect, and the column's SortOrder stays unchanged if the failure comes before the
        ' toggle at the end.
        Try
            ' The sender is kept as a TreeViewAdv so the grouped branch can walk its root children
            ' and the final redraw can be requested on it.
            Dim tree As TreeViewAdv = CType(sender, TreeViewAdv)
            ' Index 0 of the filter combo means the flat layout, where all zones hang directly
            ' under lightingModelField. Any other index means zones are grouped under intermediate
            ' rows and are handled in the Else branch.
            If cmbZGTFilter.SelectedIndex = 0 Then
                ' Stays Nothing if the column index is outside 0 to 12. The For Each below then
                ' throws, and the empty Catch ends the handler without reordering or toggling.
                Dim nodes As IOrderedEnumerable(Of Node) = Nothing
                ' This is the state from before this click. A never-sorted column (None) is
                ' treated like Ascending, so the first click on any column sorts ascending.
                Select Case e.Column.SortOrder
                    Case SortOrder.None, SortOrder.Ascending
                        Select Case e.Column.Index
                            Case 0
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).Text)
                            Case 1
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).APD)
                            Case 2
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).DaylightControl)
                            Case 3
                                ' DecimalComparer is passed only for columns 3 to 8, 10 and 11.
                                ' Columns 0, 1, 2, 9 and 12 fall back to the default ordering of
                                ' their property's type.
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).LampEfficacy, New DecimalComparer(SortOrder.Ascending))
                            Case 4
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).LightingEfficiencyPer100Lux, New DecimalComparer(SortOrder.Ascending))
                            Case 5
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).MinimumPercentage, New DecimalComparer(SortOrder.Ascending))
                            Case 6
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).DaylightFactor, New DecimalComparer(SortOrder.Ascending))
                            Case 7
                                ' TargetIlluminance is converted with CStr before it reaches the
                                ' comparer, unlike the other comparer columns, which pass the
                                ' property value directly.
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CStr(CType(x, LightingZoneNode).TargetIlluminance), New DecimalComparer(SortOrder.Ascending))
                            Case 8
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).ParasiticPower, New DecimalComparer(SortOrder.Ascending))
                            Case 9
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).PhotocellOnTimerClock)
                            Case 10
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).AreaCutOff, New DecimalComparer(SortOrder.Ascending))
                            Case 11
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).DisplayLightingLampEfficacy, New DecimalComparer(SortOrder.Ascending))
                            Case 12
                                nodes = lightingModelField.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).DisplayLightingATS)
                        End Select

                    ' This table mirrors the ascending one column for column, so both must be kept
                    ' in step.
                    Case SortOrder.Descending
                        Select Case e.Column.Index
                            Case 0
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).Text)
                            Case 1
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).APD)
                            Case 2
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).DaylightControl)
                            Case 3
                                ' The comparer is still built with SortOrder.Ascending here.
                                ' OrderByDescending inverts its result, so the direction comes
                                ' only from which LINQ method is called.
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).LampEfficacy, New DecimalComparer(SortOrder.Ascending))
                            Case 4
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).LightingEfficiencyPer100Lux, New DecimalComparer(SortOrder.Ascending))
                            Case 5
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).MinimumPercentage, New DecimalComparer(SortOrder.Ascending))
                            Case 6
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).DaylightFactor, New DecimalComparer(SortOrder.Ascending))
                            Case 7
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CStr(CType(x, LightingZoneNode).TargetIlluminance), New DecimalComparer(SortOrder.Ascending))
                            Case 8
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).ParasiticPower, New DecimalComparer(SortOrder.Ascending))
                            Case 9
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).PhotocellOnTimerClock)
                            Case 10
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).AreaCutOff, New DecimalComparer(SortOrder.Ascending))
                            Case 11
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).DisplayLightingLampEfficacy, New DecimalComparer(SortOrder.Ascending))
                            Case 12
                                nodes = lightingModelField.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).DisplayLightingATS)
                        End Select
                End Select
                ' OrderBy buffers and sorts the whole source when enumeration starts, so removing
                ' and re-adding nodes in the same collection inside this loop does not disturb the
                ' sequence being walked. Each Remove then Add moves a node to the end, so after
                ' the last move the collection is in sorted order. For example, zones A, B, C with
                ' APD 3, 1, 2 sorted ascending are moved in the order B, C, A, leaving B, C, A
                ' with values 1, 2, 3.
                For Each tn As LightingZoneNode In nodes
                    lightingModelField.Nodes.Remove(tn)
                    lightingModelField.Nodes.Add(tn)
                Next
            Else
                ' In the grouped layout, root children are group rows, and their children carry
                ' the model Node that owns the zones in their Tag. Only the zones inside each such
                ' node are sorted; the groups themselves keep their order.
                For Each nd As TreeNodeAdv In tree.Root.Children
                    For Each tna As TreeNodeAdv In nd.Children
                        ' The reordering is done on the model node's Nodes collection, not on the
                        ' view's TreeNodeAdv children.
                        Dim tn As Node = CType(tna.Tag, Node)
                        ' Declared per group so each group's children are sorted on their own,
                        ' with the same column and direction. A group with no zones gives an empty
                        ' sequence and no moves.
                        Dim nodes As IOrderedEnumerable(Of Node) = Nothing
                        Select Case e.Column.SortOrder
                            Case SortOrder.None, SortOrder.Ascending
                                Select Case e.Column.Index
                                    Case 0
                                        nodes = tn.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).Text)
                                    Case 1
                                        nodes = tn.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).APD)
                                    Case 2
                                        nodes = tn.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).DaylightControl)
                                    Case 3
                                        nodes = tn.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).LampEfficacy, New DecimalComparer(SortOrder.Ascending))
                                    Case 4
                                        nodes = tn.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).LightingEfficiencyPer100Lux, New DecimalComparer(SortOrder.Ascending))
                                    Case 5
                                        nodes = tn.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).MinimumPercentage, New DecimalComparer(SortOrder.Ascending))
                                    Case 6
                                        nodes = tn.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).DaylightFactor, New DecimalComparer(SortOrder.Ascending))
                                    Case 7
                                        nodes = tn.Nodes.OrderBy(Function(x) CStr(CType(x, LightingZoneNode).TargetIlluminance), New DecimalComparer(SortOrder.Ascending))
                                    Case 8
                                        nodes = tn.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).ParasiticPower, New DecimalComparer(SortOrder.Ascending))
                                    Case 9
                                        nodes = tn.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).PhotocellOnTimerClock)
                                    Case 10
                                        nodes = tn.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).AreaCutOff, New DecimalComparer(SortOrder.Ascending))
                                    Case 11
                                        nodes = tn.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).DisplayLightingLampEfficacy, New DecimalComparer(SortOrder.Ascending))
                                    Case 12
                                        nodes = tn.Nodes.OrderBy(Function(x) CType(x, LightingZoneNode).DisplayLightingATS)
                                End Select

                            Case SortOrder.Descending
                                Select Case e.Column.Index
                                    Case 0
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).Text)
                                    Case 1
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).APD)
                                    Case 2
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).DaylightControl)
                                    Case 3
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).LampEfficacy, New DecimalComparer(SortOrder.Ascending))
                                    Case 4
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).LightingEfficiencyPer100Lux, New DecimalComparer(SortOrder.Ascending))
                                    Case 5
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).MinimumPercentage, New DecimalComparer(SortOrder.Ascending))
                                    Case 6
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).DaylightFactor, New DecimalComparer(SortOrder.Ascending))
                                    Case 7
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CStr(CType(x, LightingZoneNode).TargetIlluminance), New DecimalComparer(SortOrder.Ascending))
                                    Case 8
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).ParasiticPower, New DecimalComparer(SortOrder.Ascending))
                                    Case 9
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).PhotocellOnTimerClock)
                                    Case 10
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).AreaCutOff, New DecimalComparer(SortOrder.Ascending))
                                    Case 11
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).DisplayLightingLampEfficacy, New DecimalComparer(SortOrder.Ascending))
                                    Case 12
                                        nodes = tn.Nodes.OrderByDescending(Function(x) CType(x, LightingZoneNode).DisplayLightingATS)
                                End Select
                        End Select

                        ' Uses the same remove-and-append reordering as the flat case, confined to
                        ' this one group's children.
                        For Each ztn As LightingZoneNode In nodes
                            tn.Nodes.Remove(ztn)
                            tn.Nodes.Add(ztn)
                        Next

                    Next

                Next
            End If

            ' Flipped only after every collection has been reordered, so the stored value is the
            ' direction the next click on this column will apply. After a first ascending sort the
            ' column holds Descending; the following click sorts descending and stores Ascending.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select
            ' Asks the control to redraw any invalidated area at once, so the new row order is
            ' shown without waiting for a later paint.
            tree.Update()
        Catch : End Try
    End Sub

End Class
