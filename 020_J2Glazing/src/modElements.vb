''' <summary>
''' Rebuilds the building's glazing element list from the glazing in every zone. Existing elements
''' are first zeroed, then each zone glazing element is merged into the element on the same storey
''' with the same sector and GUID, or added as a new one. Elements left with zero area are then
''' dropped, the grid is rebound and RefreshAll is called.
''' </summary>
Module modElements

    Public Sub UpdateElements()

        Dim DoesExist As Boolean
        Dim i As Integer
        Dim myCount As Integer

        'Wipe existing glazing elements, use setup as the baseline
        For Each ge As clsJ2GlassBE In myJ2Building.Elements
            ' Only Area and HeightOriginal are reset, so edited current values and shading survive
            ' on elements that still match a zone.
            ge.Area = 0.0!
            ge.HeightOriginal = 0.0!
        Next

        'Iterate round all zones, get their elements and sum areas for identical elements on the same storey
        For Each z In myJ2Building.AllZones
            For Each zel In z.GlazingElements

                DoesExist = False

                For Each bge As clsJ2GlassBE In myJ2Building.Elements

                    ' The storey is matched by object reference, not by name.
                    If bge.ParentStorey Is z.Storey Then
                        If bge.Sector = zel.Sector Then
                            If bge.TBDBEGUID = zel.BEGUID Then
                                DoesExist = True
                                bge.Area += zel.Area
                                ' Areas add up and the tallest height wins: zone pieces of 5 m² at
                                ' 2.4 m and 3 m² at 2.7 m give 8 m² at 2.7 m.
                                If zel.Height > bge.HeightOriginal Then
                                    bge.HeightOriginal = zel.Height
                                End If
                                Exit For
                            End If
                        End If
                    End If

                Next

                If DoesExist = False Then
                    ' A new element starts with current values equal to the original ones and with
                    ' no shading.
                    Dim newb As New clsJ2GlassBE
                    newb.Area = zel.Area
                    newb.GValueCurrent = zel.GValue
                    newb.GValueOriginal = zel.GValue
                    newb.HeightCurrent = zel.Height
                    newb.HeightOriginal = zel.Height
                    newb.Name = zel.BEName
                    newb.ParentStorey = z.Storey
                    newb.Sector = zel.Sector
                    newb.ShadingG = 0.0!
                    newb.ShadingP = 0.0!
                    newb.ShadingPoverH = 0.0!
                    newb.TBDBEGUID = zel.BEGUID
                    newb.UValueCurrent = zel.UValue
                    newb.UValueOriginal = zel.UValue
                    myJ2Building.Elements.Add(newb)
                End If

            Next
        Next

        'Finally, trim out all the unreported instances
        myCount = myJ2Building.Elements.Count
        i = 0
        ' The index moves only when nothing is removed, because a removal shifts the next item
        ' into slot i. For areas [0,4,0], the loop removes slot 0, keeps 4 and then removes the
        ' last item.
        Do While i < myCount
            With myJ2Building.Elements.Item(i)
                If .Area = 0.0 Then
                    myJ2Building.Elements.Remove(myJ2Building.Elements.Item(i))
                    myCount -= 1
                Else
                    i += 1
                End If
            End With
        Loop

        'Update the DataGridView
        myMainForm.DataGridView1.DataSource = Nothing
        ' Clearing the DataSource first makes the grid rebind even though the same list object is
        ' assigned again.
        myMainForm.DataGridView1.DataSource = myJ2Building.Elements

        RefreshAll()

    End Sub

End Module
