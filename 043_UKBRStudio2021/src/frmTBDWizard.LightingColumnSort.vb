' Reorders the lighting-zone tree when a column header is clicked. The column index picks a
' LightingZoneNode property as the key, ordered with a natural string comparer for text columns or
' DecimalComparer for numeric ones. The model's node list is then rewritten in that order by
' removing and re-appending each node. At filter index 0 the flat list under lightingModelField is
' sorted once; otherwise each group's child list two levels below the view root is sorted. The
' column's SortOrder carries state between clicks: it sets this sort's direction and is flipped
' afterwards so the next click reverses it.
Imports EDSL.Controls.Tree

Partial Public Class frmTBDWizard
    Inherits Form

#Region "Lighting"

    'New Lighting Zone node
    Private Sub tvaLighting_ColumnClicked(sender As Object, e As TreeColumnEventArgs) Handles tvaLighting.ColumnClicked

        ' The catch block below is empty, so any failure while ordering, casting or moving nodes
        ' is discarded silently. The column's SortOrder is flipped only after every step before it
        ' has run, so after a failure the next click tries the same direction again.
        Try


            ' The sender is the tree that raised the click. Its Root is read only in the per-group
            ' branch, and it is asked to repaint at the end.
            Dim tva As TreeViewAdv = DirectCast(sender, TreeViewAdv)

            ' Holds the pending ordering for the list being sorted. LINQ ordering is deferred, so
            ' no key is read and no comparison runs until the For Each loop enumerates it. In the
            ' per-group branch this variable is reassigned for each group before it is used.
            Dim o As IOrderedEnumerable(Of Node) = Nothing
            ' At filter index 0 the zones are sorted as one flat list held directly by
            ' lightingModelField. At any other index the else branch walks the groups shown in the
            ' tree and sorts each group's children separately.
            If cmbZGTFilter.SelectedIndex = 0 Then

                'sort root (only once for lighting)
                Select Case e.Column.SortOrder
                    ' A column that has never been sorted (None) is treated like Ascending, so the
                    ' first click on any column sorts ascending.
                    Case SortOrder.None, SortOrder.Ascending
                        'which column at index e.column.index?
                        Select Case e.Column.Index
                            ' The cases map column positions to properties. Columns 0 to 3, 14 and
                            ' 17 use NaturalStringComparer. Columns 4 to 13, 15 and 16 use
                            ' DecimalComparer. If a column is added or reordered in the view, this
                            ' mapping must change in all four Select blocks of this method.
                            Case 0
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).Text,
                                                                        New EDSL.Controls.Tree.NaturalStringComparer)
                            Case 1
                                ' OrderBy is a stable sort. Zones with equal keys keep their
                                ' current relative order, so sorting by one column and then
                                ' another leaves ties ordered by the earlier sort.
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).APD,
                                                                        New EDSL.Controls.Tree.NaturalStringComparer)

                            Case 2
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).DaylightControl,
                                                                        New EDSL.Controls.Tree.NaturalStringComparer)
                            Case 3
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).ConstantIlluminanceControl,
                                                                        New EDSL.Controls.Tree.NaturalStringComparer)


                            ' From here the key goes through DecimalComparer, which is built with
                            ' SortOrder.Ascending here and in the descending branch too. The
                            ' direction of the result comes from the choice between OrderBy and
                            ' OrderByDescending, not from the comparer's argument.
                            Case 4
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).LampEfficacy,
                                                                        New DecimalComparer(SortOrder.Ascending))
                            Case 5
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).MaintenanceFactor,
                                                                        New DecimalComparer(SortOrder.Ascending))

                            Case 6
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).GeneralLightingGain,
                                                                        New DecimalComparer(SortOrder.Ascending))

                            Case 7
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).MinimumPercentage,
                                                                        New DecimalComparer(SortOrder.Ascending))


                            Case 8
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).DaylightFactor,
                                                                        New DecimalComparer(SortOrder.Ascending))

                            Case 9
                                ' Columns 9 to 12 pass their property through CStr first. The key
                                ' handed to DecimalComparer is therefore the property's string
                                ' form, not the property value itself.
                                o = lightingModelField.Nodes.OrderBy(Function(x) CStr(DirectCast(x, LightingZoneNode).DesignIlluminance),
                                                                        New DecimalComparer(SortOrder.Ascending))

                            Case 10
                                o = lightingModelField.Nodes.OrderBy(Function(x) CStr(DirectCast(x, LightingZoneNode).TargetIlluminance),
                                                                        New DecimalComparer(SortOrder.Ascending))
                            Case 11
                                o = lightingModelField.Nodes.OrderBy(Function(x) CStr(DirectCast(x, LightingZoneNode).NCMMinIlluminance),
                                                                        New DecimalComparer(SortOrder.Ascending))
                            Case 12
                                o = lightingModelField.Nodes.OrderBy(Function(x) CStr(DirectCast(x, LightingZoneNode).NCMMaxIlluminance),
                                                                        New DecimalComparer(SortOrder.Ascending))

                            Case 13
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).ParasiticPower,
                                                                        New DecimalComparer(SortOrder.Ascending))

                            Case 14
                                ' Column 14 sits between numeric columns but is compared as text
                                ' with the natural string comparer.
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).PhotocellOnTimerClock,
                                                                        New EDSL.Controls.Tree.NaturalStringComparer)

                            Case 15
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).AreaCutOff,
                                                                        New DecimalComparer(SortOrder.Ascending))

                            Case 16
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).DisplayLightingLampEfficacy,
                                                                        New DecimalComparer(SortOrder.Ascending))
                            Case 17
                                o = lightingModelField.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).DisplayLightingATS,
                                                                        New EDSL.Controls.Tree.NaturalStringComparer)

                        End Select
                    ' This branch mirrors the ascending cases one for one, with the same
                    ' properties and comparers. OrderByDescending reverses the comparer's result,
                    ' so a change to a key or comparer above must be repeated here to keep both
                    ' directions consistent.
                    Case SortOrder.Descending
                        Select Case e.Column.Index
                            ' As an example, zones whose keys compare as A < B < C come out here
                            ' in the order C, B, A.
                            Case 0
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).Text,
                                                                             New EDSL.Controls.Tree.NaturalStringComparer)
                            Case 1
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).APD,
                                                                        New EDSL.Controls.Tree.NaturalStringComparer)

                            Case 2
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).DaylightControl,
                                                                        New EDSL.Controls.Tree.NaturalStringComparer)
                            Case 3
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).ConstantIlluminanceControl,
                                                                        New EDSL.Controls.Tree.NaturalStringComparer)

                            ' The same DecimalComparer(SortOrder.Ascending) is used as in the
                            ' ascending branch. OrderByDescending alone makes the result descend.
                            Case 4
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).LampEfficacy,
                                                                        New DecimalComparer(SortOrder.Ascending))
                            Case 5
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).MaintenanceFactor,
                                                                       New DecimalComparer(SortOrder.Ascending))

                            Case 6
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).GeneralLightingGain,
                                                                        New DecimalComparer(SortOrder.Ascending))

                            Case 7
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).MinimumPercentage,
                                                                       New DecimalComparer(SortOrder.Ascending))
                            Case 8
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).DaylightFactor,
                                                                        New DecimalComparer(SortOrder.Ascending))

                            Case 9
                                ' As in the ascending branch, columns 9 to 12 are compared through
                                ' their CStr text.
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) CStr(DirectCast(x, LightingZoneNode).DesignIlluminance),
                                                                        New DecimalComparer(SortOrder.Ascending))

                            Case 10
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) CStr(DirectCast(x, LightingZoneNode).TargetIlluminance),
                                                                        New DecimalComparer(SortOrder.Ascending))


                            Case 11
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) CStr(DirectCast(x, LightingZoneNode).NCMMinIlluminance),
                                                                       New DecimalComparer(SortOrder.Ascending))
                            Case 12
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) CStr(DirectCast(x, LightingZoneNode).NCMMaxIlluminance),
                                                                         New DecimalComparer(SortOrder.Ascending))


                            Case 13
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).ParasiticPower,
                                                                       New DecimalComparer(SortOrder.Ascending))

                            Case 14
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).PhotocellOnTimerClock,
                                                                       New EDSL.Controls.Tree.NaturalStringComparer)

                            Case 15
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).AreaCutOff,
                                                                       New DecimalComparer(SortOrder.Ascending))

                            Case 16
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).DisplayLightingLampEfficacy,
                                                                      New DecimalComparer(SortOrder.Ascending))

                            Case 17
                                o = lightingModelField.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).DisplayLightingATS,
                                                                       New EDSL.Controls.Tree.NaturalStringComparer)


                        End Select
                End Select

                ' The loop variable is typed LightingZoneNode. Every node in the collection must
                ' therefore be of that type, as the key selectors above already require through
                ' DirectCast.
                Dim ln As LightingZoneNode
                'MOVE NODES
                For Each ln In o
                    ' OrderBy buffers the whole source when enumeration starts. Removing and
                    ' re-adding nodes inside this loop therefore does not disturb the sequence
                    ' being iterated.
                    lightingModelField.Nodes.Remove(ln)
                    ' Appending each node in sorted order leaves the list sorted. For example,
                    ' with [B, C, A] sorted as A, B, C: moving A gives [B, C, A], moving B gives
                    ' [C, A, B], and moving C gives [A, B, C].
                    lightingModelField.Nodes.Add(ln)
                Next

            Else


                'sort zones inside each storey
                For i = 0 To tva.Root.Children.Count - 1
                    ' Each direct child of the view's root is a top-level row, visited by index.
                    Dim s As TreeNodeAdv = tva.Root.Children(i)
                    ' Each child row of that top-level row is a group whose zones are sorted
                    ' independently. Zones never move between groups.
                    For j = 0 To s.Children.Count - 1
                        ' The row's Tag holds the model node behind it. Its Nodes collection is
                        ' sorted, not the view rows, and the view is expected to follow the
                        ' model's order.
                        Dim ln As Node = DirectCast(s.Children(j).Tag, Node)
                        Select Case e.Column.SortOrder
                            ' Same None-or-Ascending rule as the flat branch. Every group in one
                            ' click is sorted in the same direction because SortOrder is only
                            ' flipped after all groups are done.
                            Case SortOrder.None, SortOrder.Ascending
                                'which column at index e.column.index?
                                Select Case e.Column.Index
                                    Case 0
                                        ' Each group's list is ordered with the same column-to-key
                                        ' mapping as the flat branch. A mapping change must be
                                        ' made in both branches.
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).Text, New EDSL.Controls.Tree.NaturalStringComparer)

                                    Case 1
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).APD, New EDSL.Controls.Tree.NaturalStringComparer)

                                    Case 2
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).DaylightControl, New EDSL.Controls.Tree.NaturalStringComparer)

                                    Case 3
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).ConstantIlluminanceControl, New EDSL.Controls.Tree.NaturalStringComparer)

                                    Case 4
                                        ' Numeric columns again use DecimalComparer built with
                                        ' SortOrder.Ascending. The direction comes from OrderBy
                                        ' here and OrderByDescending below.
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).LampEfficacy,
                                                                        New DecimalComparer(SortOrder.Ascending))
                                    Case 5
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).MaintenanceFactor,
                                                                        New DecimalComparer(SortOrder.Ascending))
                                    Case 6
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).GeneralLightingGain,
                                                                        New DecimalComparer(SortOrder.Ascending))
                                    Case 7
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).MinimumPercentage,
                                                                        New DecimalComparer(SortOrder.Ascending))

                                    Case 8
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).DaylightFactor,
                                                                        New DecimalComparer(SortOrder.Ascending))


                                    Case 9
                                        ' Columns 9 to 12 are keyed by their CStr text here too,
                                        ' matching the flat branch.
                                        o = ln.Nodes.OrderBy(Function(x) CStr(DirectCast(x, LightingZoneNode).DesignIlluminance),
                                                                        New DecimalComparer(SortOrder.Ascending))


                                    Case 10
                                        o = ln.Nodes.OrderBy(Function(x) CStr(DirectCast(x, LightingZoneNode).TargetIlluminance),
                                                                        New DecimalComparer(SortOrder.Ascending))

                                    Case 11
                                        o = ln.Nodes.OrderBy(Function(x) CStr(DirectCast(x, LightingZoneNode).NCMMinIlluminance),
                                                                        New DecimalComparer(SortOrder.Ascending))

                                    Case 12
                                        o = ln.Nodes.OrderBy(Function(x) CStr(DirectCast(x, LightingZoneNode).NCMMaxIlluminance),
                                                                        New DecimalComparer(SortOrder.Ascending))
                                    Case 13
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).ParasiticPower,
                                                                        New DecimalComparer(SortOrder.Ascending))

                                    Case 14
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).PhotocellOnTimerClock,
                                                                       New EDSL.Controls.Tree.NaturalStringComparer)

                                    Case 15
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).AreaCutOff,
                                                                       New DecimalComparer(SortOrder.Ascending))

                                    Case 16
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).DisplayLightingLampEfficacy,
                                                                       New DecimalComparer(SortOrder.Ascending))

                                    Case 17
                                        o = ln.Nodes.OrderBy(Function(x) DirectCast(x, LightingZoneNode).DisplayLightingATS,
                                                                       New EDSL.Controls.Tree.NaturalStringComparer)
                                End Select
                            ' This is the descending counterpart for the group's child list. It
                            ' uses the same properties and comparers as the ascending cases above.
                            Case SortOrder.Descending

                                Select Case e.Column.Index
                                    Case 0
                                        ' With OrderByDescending, group zones with keys A < B < C
                                        ' are re-added in the order C, B, A.
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).Text,
                                                                             New EDSL.Controls.Tree.NaturalStringComparer)
                                    Case 1
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).APD,
                                                                        New EDSL.Controls.Tree.NaturalStringComparer)

                                    Case 2
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).DaylightControl,
                                                                        New EDSL.Controls.Tree.NaturalStringComparer)

                                    Case 3
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).ConstantIlluminanceControl,
                                                                        New EDSL.Controls.Tree.NaturalStringComparer)

                                    Case 4
                                        ' The comparer argument stays SortOrder.Ascending.
                                        ' OrderByDescending is what reverses the numeric order.
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).LampEfficacy,
                                                                        New DecimalComparer(SortOrder.Ascending))

                                    Case 5
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).MaintenanceFactor,
                                                                     New DecimalComparer(SortOrder.Ascending))
                                    Case 6
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).GeneralLightingGain,
                                                                        New DecimalComparer(SortOrder.Ascending))
                                    Case 7
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).MinimumPercentage,
                                                                      New DecimalComparer(SortOrder.Ascending))

                                    Case 8
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).DaylightFactor,
                                                                        New DecimalComparer(SortOrder.Ascending))

                                    Case 9
                                        ' The descending per-group sort also keys columns 9 to 12
                                        ' by their CStr text.
                                        o = ln.Nodes.OrderByDescending(Function(x) CStr(DirectCast(x, LightingZoneNode).DesignIlluminance),
                                                                        New DecimalComparer(SortOrder.Ascending))


                                    Case 10
                                        o = ln.Nodes.OrderByDescending(Function(x) CStr(DirectCast(x, LightingZoneNode).TargetIlluminance),
                                                                        New DecimalComparer(SortOrder.Ascending))


                                    Case 11
                                        o = ln.Nodes.OrderByDescending(Function(x) CStr(DirectCast(x, LightingZoneNode).NCMMinIlluminance),
                                                                       New DecimalComparer(SortOrder.Ascending))
                                    Case 12
                                        o = ln.Nodes.OrderByDescending(Function(x) CStr(DirectCast(x, LightingZoneNode).NCMMaxIlluminance),
                                                                       New DecimalComparer(SortOrder.Ascending))
                                    Case 13
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).ParasiticPower,
                                                                      New DecimalComparer(SortOrder.Ascending))

                                    Case 14
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).PhotocellOnTimerClock,
                                                                    New EDSL.Controls.Tree.NaturalStringComparer)
                                    Case 15
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).AreaCutOff,
                                                                      New DecimalComparer(SortOrder.Ascending))
                                    Case 16
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).DisplayLightingLampEfficacy,
                                                                       New DecimalComparer(SortOrder.Ascending))
                                    Case 17
                                        o = ln.Nodes.OrderByDescending(Function(x) DirectCast(x, LightingZoneNode).DisplayLightingATS,
                                                                       New EDSL.Controls.Tree.NaturalStringComparer)
                                End Select
                        End Select
                        ' The remove-and-append pass is repeated for each group, so it runs once
                        ' per group on that group's own list only.
                        Dim lzn As LightingZoneNode
                        'MOVE NODES
                        For Each lzn In o
                            ' The ordering was buffered when the loop started, so removing nodes
                            ' from ln.Nodes during the loop does not affect which nodes are
                            ' visited.
                            ln.Nodes.Remove(lzn)
                            ln.Nodes.Add(lzn)
                        Next

                    Next
                Next

            End If

            ' The flip runs once, after whichever branch ran, so every group in a click shares one
            ' direction. The property therefore names the direction the next click will use.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    ' After an ascending sort, the next click on this column sorts descending. For
                    ' example, a first click on an unsorted column (None) sorts ascending and
                    ' leaves Descending stored here.
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    ' After a descending sort, the next click sorts ascending again, so repeated
                    ' clicks alternate between the two directions.
                    e.Column.SortOrder = SortOrder.Ascending
            End Select
            ' Asks the control to repaint so the reordered rows are drawn right away.
            tva.Update()

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
