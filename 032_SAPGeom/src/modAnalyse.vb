Partial Module modAnalyse
    '+++   The main analysis routine. As you look through this you will find that about half way down routines start appearing out of
    '   order because, as I wrote the code, I thought or researched more carefully the order in which the lower level execution should
    '   be done. Therefore some of the older code may take a nonstandard approach to stuff covered later.
    '+++
    Public Sub AnalyseSurveyData()
        ' Each stage reads types and flags set by the stages before it. ErrorState is tested
        ' after every stage, so the first failure ends the run with the later stages skipped.
        mySGData = New clsSGData()
        CompileSurveyData()
        If ErrorState Then Return
        UpdateProg(15)

        'Clear survey data because it is no longer needed.
        mySurveyData.Clear()
        ' Nothing after CompileSurveyData may use mySurveyData, myDwellingData or
        ' myStoreyData, because they are Nothing from here on.
        mySurveyData = Nothing
        myDwellingData.Clear()
        myDwellingData = Nothing
        myStoreyData.Clear()
        myStoreyData = Nothing

        ' Progress runs from 15 towards 90. "/" on two Integers yields a Double, so step 1
        ' reports 15 + 75 × 1 / 37 ≈ 17.03. NumSteps is the divisor for every stage below.
        Dim BaseProg As Integer = 15 : Dim ProgIncr As Integer = 75
        Dim CurrStep As Integer = 0 : Dim NumSteps As Integer = 37

        CollectAllWindowDetails()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        CheckAllPartyWalls()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        ' CheckColdLinks considers only surfaces still typed ColdLink, so it must follow
        ' CheckAllPartyWalls, which has already made same-dwelling links Interior.
        CheckColdLinks()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        If globalOptions.PlanAssessorXML Then
            ' The living-area totals use the detailed types set by the two link checks, such
            ' as InternalFloor and ColdLinkFloor.
            CheckLivingAreas()
            If ErrorState Then Return
            CurrStep += 1
        End If
        ' With PlanAssessorXML off, CurrStep is not advanced, so every later stage reports one
        ' step lower.
        UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        ' ProcessInternalWalls is handed the step count reached so far.
        ProcessInternalWalls(CurrStep)
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        ' Storey floor areas are rebuilt from floor surfaces, including those just
        ' reclassified as internal, party or cold-link floors.
        CollectAllStoreyDimensions()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        ' The copies are made before ExcavateAllHoles, so each copy starts from an unexcavated
        ' perimeter and is excavated on its own.
        CreateAllExtraSurfaces()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        ResolveAllInternalFloorBridges()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        ' Internal floor and ceiling areas must be taken before RemoveAllInternalFloors.
        CollectAllInternalFloorCeilingAreas()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        RemoveAllInternalFloors()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        ' Hole areas are deducted separately here, so this must come before ExcavateAllHoles.
        CollectAllSurfaceAreas()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        ' This needs the window heat-loss elements created by CollectAllSurfaceAreas.
        CalculateAllWindowUValues()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        ' False means merges are not limited to one storey or one building element.
        MergeAllSurfaces(False)
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        MergeAllWindowPerimeters()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        FindAllWindowBridges()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        DiscardAllSmallSurfaces()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        ExcavateAllHoles()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        FindAllBridges()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        IdentifyAllMissingBridges()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        CalculateBridgingSuccess()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        ' Types are assigned before CleanupAllBridges, whose overwrite rules compare them.
        DetermineAllBridgeTypes()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        CleanupAllBridges()
        If ErrorState Then Return
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        If globalOptions.SummariseBridges Then
            ' This combines bridges by description and type, so it comes after every step that
            ' changes bridge types.
            MergeAllBridges()
            If ErrorState Then Return
        End If
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

        If globalOptions.CreateZoneGroups Then
            CreateZoneGroups()
            If ErrorState Then Return
        End If
        CurrStep += 1 : UpdateProg(BaseProg + ProgIncr * (CurrStep / NumSteps))

    End Sub

    ''' <summary>
    ''' The group is named "SAP Dwelling " followed by the dwelling name. An existing group of
    ''' that name is reused and emptied before the zones are inserted, so re-running does not
    ''' duplicate membership.
    ''' </summary>
    Public Sub CreateZoneGroups()
        '+++   Creates zone groups. 
        ' Adds the group if it doesn't exist.
        '+++
        For i = 0 To mySGData.NumDwellings - 1

            Dim myDwel = mySGData.Dwelling(i)
            Dim myZoneGroupName As String = "SAP Dwelling " & myDwel.Name

            ' Get zone group or create it
            Dim myZoneGroup As TBD.ZoneGroup = Nothing
            myZoneGroup = myTBDDoc.Building.GetZoneGroupByName(myZoneGroupName)
            If myZoneGroup Is Nothing Then
                myZoneGroup = myTBDDoc.Building.AddZoneGroup()
            End If

            myZoneGroup.name = myZoneGroupName
            myZoneGroup.type = 0
            myZoneGroup.ClearZones()

            ' Add zones 
            For j = 0 To myDwel.NumZoneGUIDs - 1

                Dim myZone = myTBDDoc.Building.FindZone(myDwel.ZoneGUIDs(j))
                myZoneGroup.InsertZone(myZone)
            Next
        Next

    End Sub

    ''' <summary>
    ''' This sums the areas of downward-facing (inclination 180) floor-type surfaces in living
    ''' zones into LivingAreaDetails, keyed by element name and heat-loss type.
    ''' </summary>
    Public Sub CheckLivingAreas()
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            Dim myDwel = mySGData.Dwelling(Me1)
            If myDwel.LivingAreaArea = 0 Then Continue For
            For m3 = 0 To myDwel.NumSurfaces - 1
                If ErrorState Then Exit For
                Dim mySurf = myDwel.Surface(m3)
                Dim myHT As sapHeatLossType = sapHeatLossType.NotSpecified
                If Not mySurf.Ignore AndAlso mySurf.ParentZoneLiving AndAlso mySurf.Inclination = 180 Then
                    mySurf.RefreshTwoDPoly()
                    Dim myArea As Single = Area2DPoly(mySurf.VH.TwoDPoly)
                    '
                    Select Case mySurf.DetailedType
                        Case sapDetailedType.AirExposedFloor
                            myHT = sapHeatLossType.ExposedFloor

                        Case sapDetailedType.BasementFloor
                            myHT = sapHeatLossType.BasementFloor

                        Case sapDetailedType.GroundFloor
                            myHT = sapHeatLossType.GroundFloor

                        Case sapDetailedType.ColdLinkFloor
                            myHT = sapHeatLossType.ColdLinkFloor

                        Case sapDetailedType.PartyFloor
                            myHT = sapHeatLossType.PartyFloor

                        Case sapDetailedType.InternalFloor
                            myHT = sapHeatLossType.InternalFloor

                        ' Surfaces of any other detailed type add nothing to the living-area
                        ' totals.
                        Case Else
                            Continue For
                    End Select
                    '
                    ' Accumulate the area for the matching type and name. 
                    Dim Matched As Boolean = False
                    For Each myLivingDetail In myDwel.LivingDetails
                        For Each myEK As clsElementKey In myElementKeyRing
                            ' The first element key with this surface's GUID decides. If its
                            ' name differs from the detail's name, the key search stops there.
                            If myEK.GUID = mySurf.BEGuid Then
                                If myEK.Name = myLivingDetail.Name Then
                                    Matched = True
                                    Exit For
                                Else
                                    Exit For
                                End If
                            End If
                        Next
                        If Matched Then
                            Matched = False
                            If myLivingDetail.HeatLossType = myHT Then
                                Matched = True
                                myLivingDetail.Area += myArea
                            End If
                        End If
                    Next
                    ' If no element key has the surface's GUID, the new detail's Name is left
                    ' unset.
                    If Not Matched Then
                        Dim myNewLivingDetail As New LivingAreaDetails()
                        myNewLivingDetail.Area = myArea
                        myNewLivingDetail.HeatLossType = myHT
                        For Each myEK As clsElementKey In myElementKeyRing
                            If myEK.GUID = mySurf.BEGuid Then
                                myNewLivingDetail.Name = myEK.Name
                                Exit For
                            End If
                        Next
                        myDwel.LivingDetails.Add(myNewLivingDetail)
                    End If
                    '
                End If
            Next
        Next
    End Sub

    Public Sub CreateAllExtraSurfaces()
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            Dim myDwel = mySGData.Dwelling(Me1)
            For m3 = 0 To myDwel.NumSurfaces - 1
                If ErrorState Then Exit For
                Dim mySurf = myDwel.Surface(m3)
                ' If no holes then don't consider.
                If mySurf.NumHoles > 0 Then
                    ' Each surface with holes gets an excavated copy appended to the
                    ' dwelling's extra surfaces. The original keeps its unexcavated outline.
                    ' ExtraSurfIndex is read before the append, so it equals the copy's
                    ' position in that list.
                    Dim newSurf As New clsSGSurface()
                    ' Copy perimeter vertices into new surface
                    newSurf.VH.CopyVH(mySurf.VH)
                    ' Copy hole vertices into new surface
                    For i = 0 To mySurf.NumHoles - 1
                        newSurf.AddHoleLast(mySurf.Holes(i))
                    Next
                    ' Excavate holes working on the new surface
                    ExcavateSurfaceHoles(newSurf)
                    ' Set the detail type and orientation of the new surface
                    newSurf.DetailedType = mySurf.DetailedType
                    newSurf.Orientation = mySurf.Orientation
                    newSurf.Inclination = mySurf.Inclination
                    newSurf.StoreyIndex = mySurf.StoreyIndex
                    '
                    ' Note index of extra surface within parent surface
                    ' i.e. The first surface has index 0, but if it 
                    ' goes into an extra surface, that becomes 1.
                    mySurf.ExtraSurfIndex = myDwel.NumExtraSurfaces
                    '
                    ' Add extra surface to dwelling
                    myDwel.AddExtraSurfaceLast(newSurf)
                End If
            Next m3
        Next Me1
    End Sub

    Public Sub ExcavateAllHoles()
        'Replace the parent VH with a new VH that includes excavated holes.
        'The holes are not completely removed from the surface, they are excavated so
        'several bridges can span the area formerly covered by the hole.
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            Dim myDwel = mySGData.Dwelling(Me1)
            For m3 = 0 To myDwel.NumSurfaces - 1
                If ErrorState Then Exit For
                Dim mySurf = myDwel.Surface(m3)
                ExcavateSurfaceHoles(mySurf)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Holes are taken in list order and stay in the Holes list afterwards. Ignored surfaces
    ''' and surfaces with no holes return at once. A failure on any hole raises ErrorAndExit and
    ''' leaves the remaining holes unprocessed.
    ''' </summary>
    Public Sub ExcavateSurfaceHoles(ByRef thisSurf As clsSGSurface)

        If thisSurf.Ignore OrElse thisSurf.NumHoles() < 1 Then Exit Sub

        ' If we are here we can have one or more holes.
        For i = 0 To thisSurf.NumHoles() - 1

            Dim ThisHole As clsSGVertexHolder = thisSurf.Holes(i)
            ' Cache a copy in easy to read variable names
            Dim ParentVH As clsSGVertexHolder = thisSurf.VH
            '
            '   The basic method is to find a close match between points in the parent and hole
            '   Then add the hole after the parent coordinate and go back to the match on the parent,
            '   then finally carry on along the parent.
            '   Note that we might have to reverse the direction of hole winding to get this to work.
            '   It will be the intersection that detects the need (if it does).
            '
            ' To find a match, we need to see that an edge between two points parent doesn't intersect
            ' with the converse edge in the hole (noting that windings are in opposite directions).
            ' We can do this using the 2-D projection.
            Dim Distance As Single = 1.0E+8 ' Bigger than the biggest conceivable
            Dim myHypot As Single = 0
            Dim P As Long = -1 ' Index of best parent coordinate seen so far
            Dim C As Long = -1 ' Index of best coordinate in the child
            ' These are highest indices (count minus one) and are used as inclusive loop
            ' bounds.
            Dim nParentVerts As Long = ParentVH.NumVerts() - 1
            Dim nChildVerts As Long = ThisHole.NumVerts() - 1
            ' Create the copy of the parent verts expanded to include hole verts
            Dim ExpandedVH As New clsSGVertexHolder()
            For i1 = 0 To nParentVerts
                ExpandedVH.AddVertex(ParentVH(i1, 0), ParentVH(i1, 1), ParentVH(i1, 2))
            Next
            For i1 = 0 To nChildVerts
                ExpandedVH.AddVertex(ThisHole(i1, 0), ThisHole(i1, 1), ThisHole(i1, 2))
            Next
            ' The parent and the hole are projected together and then split. Both therefore
            ' share one 2-D frame, so distances and crossings measured between them are
            ' comparable.
            Dim ExpandedFP As clsFlatPolygon
            ExpandedFP = TwoDPolyFromVH(ExpandedVH)
            ' split the vertices into polyparent and polychild for efficiency
            Dim myPP As New clsFlatPolygon()
            For i1 = 0 To nParentVerts
                myPP.AddCoord(ExpandedFP.X(i1), ExpandedFP.Y(i1))
            Next
            Dim myPCH As New clsFlatPolygon()
            For i1 = 0 To nChildVerts
                myPCH.AddCoord(ExpandedFP.X(i1 + nParentVerts + 1), ExpandedFP.Y(i1 + nParentVerts + 1))
            Next
            Dim ParentP(1) As Single
            Dim ChildP(1) As Single

            For pi As Long = 0 To nParentVerts
                ParentP(0) = myPP.X(pi) : ParentP(1) = myPP.Y(pi)
                For ci As Long = 0 To nChildVerts
                    myHypot = Hypot(myPP.X(pi) - myPCH.X(ci), myPP.Y(pi) - myPCH.Y(ci))
                    ' The cheap distance test comes first, so the crossing tests run only for
                    ' pairs that would beat the best pair found so far.
                    If myHypot < Distance Then
                        ChildP(0) = myPCH.X(ci) : ChildP(1) = myPCH.Y(ci)
                        ' A parent/hole pair is accepted only if the segment joining them
                        ' crosses neither the outline nor the hole. Each test skips the edges
                        ' at its own index. Distance shrinks only on accepted pairs, so P and
                        ' C end up as the closest pair whose link crosses nothing.
                        If Not myPP.TestLineCross(ParentP, ChildP, pi) AndAlso Not myPCH.TestLineCross(ParentP, ChildP, ci) Then
                            Distance = myHypot
                            P = pi
                            C = ci
                        End If
                    End If
                Next
            Next

            ' If Distance still holds its starting value, no parent/hole pair could be linked
            ' without crossing an edge.
            If Distance = 1.0E+8 Then ErrorAndExit("Failed to interpret room geometry.") : Exit Sub

            ' Cache parent coordinate that anchors the bridge as we might need to revisit this
            Dim AnchorX As Single = ParentVH(P, 0)
            Dim AnchorY As Single = ParentVH(P, 1)
            Dim AnchorZ As Single = ParentVH(P, 2)

            ' We reach here with a pair of matching points on the closest of the holes to the parent.
            ' Now backup the parent in case we need to revisit this crossing.
            Dim History As New clsSGVertexHolder()
            ' This snapshot is taken before any insertion. The reverse-winding attempt
            ' restores it so that it starts from the untouched perimeter.
            History.CopyVH(ParentVH)

            ' Construct the excavation and insert it duplicating the vertex in the parent where the holes
            ' joins to the parent (this is how holes are flagged).
            ParentVH.InsertVertex(P, ThisHole(C, 0), ThisHole(C, 1), ThisHole(C, 2)) 'Insert hole winding after one vertex.
            ' Together with the insert just above, every insert here uses index P. In all,
            ' nChildVerts + 3 vertices are added: the whole hole, a second copy of hole vertex
            ' C, and a second copy of the anchor. Both ends of the cut therefore appear twice,
            ' so the outline can run out to the hole, round it, and back along the same line
            ' without the hole being removed.
            Dim ChildexVert As Long
            For cr = nChildVerts To 0 Step -1
                ' This wraps the hole index so that the walk is based at C. Example: a
                ' 4-vertex hole (nChildVerts 3) with C = 2 takes cr = 3, 2, 1, 0 to hole
                ' indices 1, 0, 3, 2.
                ChildexVert = cr + C : If ChildexVert > nChildVerts Then ChildexVert -= (nChildVerts + 1)
                ParentVH.InsertVertex(P, ThisHole(ChildexVert, 0), ThisHole(ChildexVert, 1), ThisHole(ChildexVert, 2))
            Next
            ' The anchor copy closes the cut. When AllowColocation is off, the duplicated cut
            ' ends cannot stay on top of each other, so RetractHole has to separate them
            ' without making the cut cross the outline.
            ParentVH.InsertVertex(P, AnchorX, AnchorY, AnchorZ)
            '
            ' If we aren't allowing colocation, then the hole is now fatally broken, so retract it.
            If Not ParentVH.AllowColocation Then
                ' Retract from the 3-D plane until we get back to a 2-D polygon.
                If Not RetractHole(ParentVH, P, nChildVerts) Then
                    DBGMSG("Reverse hole")
                    ' Try reverse winding.
                    ParentVH.CopyVH(History)
                    Dim BackIndex As Long
                    For i9 = 0 To nChildVerts Step 1
                        ' The outline has just been restored from History, so this attempt
                        ' starts from the original vertices. Here the same wrap runs in
                        ' ascending order. With C = 2 on a 4-vertex hole, i9 = 0..3 gives 2,
                        ' 3, 0, 1, so the hole goes in the opposite sequence to the first
                        ' attempt. The inserts of C and the anchor below keep the same
                        ' nChildVerts + 3 layout that RetractHole expects.
                        BackIndex = i9 + C : If BackIndex > nChildVerts Then BackIndex -= (nChildVerts + 1)
                        ParentVH.InsertVertex(P, ThisHole(BackIndex, 0), ThisHole(BackIndex, 1), ThisHole(BackIndex, 2))
                    Next
                    ParentVH.InsertVertex(P, ThisHole(C, 0), ThisHole(C, 1), ThisHole(C, 2)) 'Return to the crossing on the hole.
                    ParentVH.InsertVertex(P, AnchorX, AnchorY, AnchorZ)
                    If Not RetractHole(ParentVH, P, nChildVerts) Then
                        ' Neither forward (normal) nor reverse winding of the hole seems to work, so give up.
                        ErrorAndExit("Failed to interpret room geometry.") : Exit Sub
                    End If
                End If
            End If
            '
            ParentVH.PurgeRedundant()

        Next

    End Sub

    Public Sub CalculateBridgingSuccess()
        'Tally the bridging success (%) for each dwelling
        For Me1 = 0 To mySGData.NumDwellings - 1
            Dim myDwel = mySGData.Dwelling(Me1)
            ' A dwelling is reported only when some bridge length failed. Every bridge in the
            ' list counts, whether ignored or not.
            If myDwel.FailedBridgeLength <> 0 Then
                Dim myNumBridges As Integer = myDwel.NumBridges()
                Dim H = 0 : Dim BridgedLength As Single = 0
                While (H < myNumBridges)
                    ' Each bridge length is counted twice. Example: bridges of 3 and 2 give
                    ' 10; with a failed length of 2.5 that is 10 × 100 / 12.5 = 80%.
                    BridgedLength += 2 * myDwel.Bridges(H).Length()
                    H += 1
                End While
                ' Cold-area dwellings go to the debug log only.
                If myDwel.ColdArea Then
                    AddDebugCommentToLogFile("Bridging success for dwelling " & myDwel.Name & ": " & (BridgedLength * 100 / (BridgedLength + myDwel.FailedBridgeLength)) & "%.")
                Else
                    AddCommentToLogFile("Bridging success for dwelling " & myDwel.Name & ": " & (BridgedLength * 100 / (BridgedLength + myDwel.FailedBridgeLength)) & "%.")
                End If
            End If
        Next Me1
    End Sub

    '   Hunt through cold links looking for matching surfaces.
    Public Sub CheckColdLinks()
        ' For each cold-area dwelling, its ColdLink surfaces are paired with ColdLink surfaces
        ' in every other dwelling whose zone-surface GUIDs are swapped. Both faces become
        ' ColdLinkNoHeatLoss. Only the other dwelling's face gets a cold-link detailed type.
        ' Once a cold face has been retyped, it is skipped when later dwellings are checked.
        Dim ND As Integer = mySGData.NumDwellings
        Dim DC = 0
        While DC < ND
            Dim myColdDwel = mySGData.Dwelling(DC)
            If Not myColdDwel.ColdArea Then
                DC += 1 : Continue While
            End If
            Dim NC = 0
            While NC < ND
                If NC = DC Then
                    NC += 1 : Continue While
                End If
                Dim myMainDwel = mySGData.Dwelling(NC)

                Dim mySS As Integer = myColdDwel.NumSurfaces()
                Dim m1 = 0
                While (m1 < mySS)
                    Dim mySurf As clsSGSurface = myColdDwel.Surface(m1)
                    If mySurf.SurfType <> sapSurfType.ColdLink Then m1 += 1 : Continue While

                    Dim clSS As Integer = myMainDwel.NumSurfaces
                    Dim cl = 0
                    While (cl < clSS)
                        Dim clSurf As clsSGSurface = myMainDwel.Surface(cl)
                        If clSurf.SurfType <> sapSurfType.ColdLink Then cl += 1 : Continue While
                        '
                        If clSurf.ZoneSurfaceGUID1 = mySurf.ZoneSurfaceGUID2 AndAlso mySurf.ZoneSurfaceGUID1 = clSurf.ZoneSurfaceGUID2 Then
                            Select Case clSurf.DetailedType
                                Case sapDetailedType.PartyCeiling
                                    clSurf.SurfType = sapSurfType.ColdLinkNoHeatLoss
                                    mySurf.SurfType = sapSurfType.ColdLinkNoHeatLoss
                                    clSurf.DetailedType = sapDetailedType.ColdLinkCeiling

                                Case sapDetailedType.PartyCeilingRoof
                                    clSurf.SurfType = sapSurfType.ColdLinkNoHeatLoss
                                    mySurf.SurfType = sapSurfType.ColdLinkNoHeatLoss
                                    clSurf.DetailedType = sapDetailedType.RoofCeilingColdLink

                                Case sapDetailedType.PartyWall
                                    clSurf.SurfType = sapSurfType.ColdLinkNoHeatLoss
                                    mySurf.SurfType = sapSurfType.ColdLinkNoHeatLoss
                                    clSurf.DetailedType = sapDetailedType.ColdLinkWall

                                Case sapDetailedType.PartyWallRoof
                                    clSurf.SurfType = sapSurfType.ColdLinkNoHeatLoss
                                    mySurf.SurfType = sapSurfType.ColdLinkNoHeatLoss
                                    clSurf.DetailedType = sapDetailedType.RoofWallColdLink

                                Case sapDetailedType.PartyFloor
                                    clSurf.SurfType = sapSurfType.ColdLinkNoHeatLoss
                                    mySurf.SurfType = sapSurfType.ColdLinkNoHeatLoss
                                    clSurf.DetailedType = sapDetailedType.ColdLinkFloor

                                ' Any other detailed type on a matched face stops the whole
                                ' check.
                                Case Else
                                    ErrorAndExit("Found an unexpected cold link surface.") : Exit Sub
                            End Select
                        End If
                        cl += 1
                    End While
                    m1 += 1
                End While
                NC += 1
            End While
            DC += 1
        End While

    End Sub

    Public Sub DiscardAllSmallSurfaces()
        For D1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            DiscardDwellingSmallSurfaces(mySGData.Dwelling(D1))
        Next
    End Sub

    Public Sub DiscardDwellingSmallSurfaces(myDwel As clsSGDwelling)
        For i = 0 To myDwel.NumSurfaces - 1
            Dim mySurf As clsSGSurface = myDwel.Surface(i)
            If mySurf.Ignore Then Continue For
            If mySurf.Inclination = 90 Then
                ' This is a wall. Compare its area with its height.
                mySurf.RefreshTwoDPoly()
                ' The area divided by the vertical extent gives the wall's horizontal length.
                ' Example: 0.1 / 2.5 = 0.04, which is below 0.05, so the wall is ignored.
                Dim thickness As Single = Area2DPoly(mySurf.VH.TwoDPoly)
                Dim width As Single = mySurf.VH.MaxZ() - mySurf.VH.MinZ()
                If thickness / width < 0.05 Then
                    AddDebugCommentToLogFile("INFO: Discarded a very thin wall")
                    mySurf.Ignore = True
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' There is no ErrorState test before each dwelling. After a failure the error is reported
    ''' again with the dwelling's name.
    ''' </summary>
    Public Sub IdentifyAllMissingBridges()
        'Identify those surfaces that need a bridge to complete a room and build them.
        For Me1 = 0 To mySGData.NumDwellings - 1
            '
            IdentifyDwellingMissingBridges(mySGData.Dwelling(Me1))
            '
            If ErrorState Then ErrorAndExit("Error was encountered in dwelling """ & mySGData.Dwelling(Me1).Name & """ geometry.") : Exit Sub
        Next

    End Sub

    Public Sub CalculateAllWindowUValues()
        For D1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            CalculateDwellingWindowUValues(mySGData.Dwelling(D1))
        Next
    End Sub

    Public Sub CalculateDwellingWindowUValues(myDwel As clsSGDwelling)

        ' Window and door elements are created without a U-value by
        ' CollectDwellingSurfaceAreas. This is where they get one, from WindowDetails whose
        ' Name matches the element name.
        Dim numHLE = myDwel.NumHLElements()
        Dim hle = 0
        While hle < numHLE
            Dim my_hl_el = myDwel.HLElements(hle)
            Select Case my_hl_el.HLType
                Case sapHeatLossType.RoofWindow, sapHeatLossType.WallWindowHorizontalGlazing, sapHeatLossType.WallWindowNonHorizontalGlazing, sapHeatLossType.WallDoor
                    ' Process this heat loss element
                    Dim totalArea As Single = 0
                    Dim sumAU As Single = 0
                    For Each wd As clsWindowDetails In myDwel.WindowDetails
                        If wd.Name = my_hl_el.Name Then
                            ' This blends pane and frame by pane fraction. Example: fraction
                            ' 0.8 with pane 1.2 and frame 2.0 gives 0.8 × 1.2 + 0.2 × 2.0 =
                            ' 1.36.
                            Dim uValue = wd.FractionPane * wd.PaneUValue + (1 - wd.FractionPane) * wd.FrameUValue
                            totalArea += wd.TotalArea
                            sumAU += wd.TotalArea * uValue
                        End If
                    Next
                    ' This is the area-weighted mean of the window U-values sharing this
                    ' element name. Example: one window of 2.0 at 1.36 and one of 1.0 at 1.6
                    ' give (2.72 + 1.6) / 3.0 = 1.44.
                    my_hl_el.UValue = sumAU / totalArea
                    hle += 1
                Case Else ' Not a type that wants a window u-value.
                    hle += 1
            End Select
        End While
    End Sub

    Public Sub CollectAllWindowDetails()
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            CollectDwellingWindowDetails(mySGData.Dwelling(Me1))
        Next
    End Sub


    Public Sub CollectDwellingWindowDetails(mydwel As clsSGDwelling)
        ' This works off the windows of each surface, one row of window details per window.

        Dim dnumsurfs As Integer = mydwel.NumSurfaces
        Dim wc = 0
        While wc < dnumsurfs
            Dim mySurf = mydwel.Surface(wc)
            If mySurf.Ignore Then wc += 1 : Continue While

            Dim myNumWin As Integer = mySurf.NumWindows()
            Dim WI = 0
            While WI < myNumWin
                ' This check sits inside the window loop, so a surface inclined beyond 90
                ' degrees is rejected only when it carries windows.
                If mySurf.Inclination > 90 Then
                    ErrorAndExit("Unexpected window inclination, " & mySurf.Inclination & ".") : Exit Sub
                End If

                Dim myWin As clsSGWindow = mySurf.Windows(WI)
                Dim myWD As New clsWindowDetails

                ' TotalArea is frame plus pane (see CompileSurveyData). Example: pane 1.6 and
                ' frame 0.4 give a fraction of 0.8.
                myWD.FractionPane = myWin.PaneArea() / myWin.TotalArea()
                myWD.FrameConstructionName = myWin.FrameConstructionName
                myWD.FrameUValue = FindUValueFromName(myWin.FrameConstructionName)
                myWD.GValue = FindGValueFromName(myWin.PaneConstructionName)
                If mySurf.Inclination = 0 Then
                    ' A horizontal window has no vertical extent, so its longest edge stands
                    ' in for the height.
                    myWD.Height = myWin.VH.LongestEdge()
                Else
                    Dim myAngles = JustAngles(myWin.VH)
                    Dim Inc As Single = myAngles(1)
                    ' This is the height along the slope: the vertical extent divided by the
                    ' sine of the window's own inclination. Example: a rise of 1.0 at 30
                    ' degrees gives 1.0 / 0.5 = 2.0. At 90 degrees the height equals the
                    ' vertical extent.
                    myWD.Height = (myWin.VH.MaxZ() - myWin.VH.MinZ()) / Math.Sin(RadFromDeg(Inc))
                End If
                myWD.Inclination = mySurf.Inclination
                myWD.IsDoor = myWin.IsDoor()
                For Each mySAPEK As clsElementKey In myElementKeyRing
                    If mySAPEK.GUID = mySurf.BEGuid Then
                        ' Tag the location instead of the window name because we need this for the output file.
                        ' Remember - each window appears on its own row. We want to be able to find window names easily.
                        myWD.LocationDescription = mySAPEK.Name
                        Exit For
                    End If
                Next
                myWD.Name = myWin.BEName
                myWD.Orientation = mySurf.Orientation
                myWD.PaneConstructionName = myWin.PaneConstructionName
                myWD.PaneUValue = FindUValueFromName(myWin.PaneConstructionName)
                myWD.TotalArea = myWin.TotalArea
                ' The width is derived from area and height. Example: 3.0 / 2.0 = 1.5.
                myWD.Width = myWD.TotalArea / myWD.Height

                mydwel.WindowDetails().Add(myWD)

                WI += 1
            End While

            ' If the surface is a glazed roof or glazed wall, then record the area of the surface not covered by its windows.
            If mySurf.DetailedType = sapDetailedType.GlazedWall OrElse mySurf.DetailedType = sapDetailedType.GlazedRoof Then
                ' Glazed walls and roofs also get one row for the glazing not taken up by
                ' their own windows.
                Dim myBESAP As clsElementKey = FindElementKeyFromGUID(mySurf.BEGuid)
                ' Create new window details to record the area in the surface not covered by existing windows (of whatever).
                Dim myWD As New clsWindowDetails
                ' The surface's secondary building element takes the place of the frame.
                ' Example: a SecondaryBEFraction of 0.15 gives a pane fraction of 0.85.
                If mySurf.SecondaryBEFraction > 0 Then
                    myWD.FractionPane = 1 - mySurf.SecondaryBEFraction
                    myWD.FrameConstructionName = mySurf.SecondaryConsName
                    myWD.FrameUValue = FindUValueFromName(mySurf.SecondaryConsName)
                Else
                    myWD.FractionPane = 1
                    myWD.FrameConstructionName = "N/A"
                    myWD.FrameUValue = 0
                End If
                myWD.GValue = myBESAP.UValueInternal
                If mySurf.Inclination = 0 Then
                    myWD.Height = mySurf.VH.MaxY - mySurf.VH.MinY
                    myWD.Width = mySurf.VH.MaxX - mySurf.VH.MinX
                Else
                    Dim myAngles = JustAngles(mySurf.VH)
                    Dim inclination As Single = myAngles(1)
                    myWD.Height = (mySurf.VH.MaxZ - mySurf.VH.MinZ) / Math.Sin(RadFromDeg(inclination))
                    myWD.Width = Hypot(mySurf.VH.MaxX - mySurf.VH.MinX, mySurf.VH.MaxY - mySurf.VH.MinY)
                End If
                myWD.Inclination = mySurf.Inclination
                myWD.IsDoor = False
                myWD.Name = myBESAP.Name
                myWD.Orientation = mySurf.Orientation
                myWD.PaneConstructionName = myBESAP.ConstructionName
                myWD.PaneUValue = myBESAP.UValue
                mySurf.RefreshTwoDPoly()
                myWD.TotalArea = Area2DPoly(mySurf.VH.TwoDPoly)
                ' Each window's area is subtracted in turn, with the result clamped at zero
                ' after each step. Example: a surface of 6.0 with windows of 2.5 and 4.0 gives
                ' 3.5, then 0.
                For i1 = 0 To mySurf.NumWindows - 1
                    myWD.TotalArea -= mySurf.Windows(i1).TotalArea
                    If myWD.TotalArea < 0 Then
                        DBGVITAL("WARNING: Window area dropped below zero")
                        myWD.TotalArea = 0
                    End If
                Next

                mydwel.WindowDetails().Add(myWD)
            End If

            If ErrorState Then Exit Sub
            wc += 1
        End While

    End Sub

    ''' <summary>
    ''' The calls below are chained, because types written by one call are inputs to later ones.
    ''' P8 written under rule 2 feeds the P8/E7 call. E24 written under rule 3 feeds both E24
    ''' calls. P6 written under rule 4 by the two P1 calls feeds the final P6/P3 call. Moving or
    ''' removing a call changes which bridges reach the calls after it.
    ''' </summary>
    Public Sub CleanupAllBridges()
        '+++   Changes a few bridges to avoid double accounting.
        ' If you see a merger done here twice then it implies one of the 
        ' elements appears in more than one dataset for the same bridge, so
        ' probably two windows sharing an edge?
        '+++
        '
        '   *** ORDER HERE MATTERS
        '   ** We work from the worst down to the best so we never replace an E6 with a P1 this way. 
        '   * This has been changed so that P1 and P7 are now lowest in preference.

        OverwriteBuildingBridges(sapBridgeType.E25, sapBridgeType.E18, 0)

        OverwriteBuildingBridges(sapBridgeType.E11, sapBridgeType.E6, 0)
        ' Rule 1 turns cold-area E11 bridges into E10 and then lets a matching E12 in a
        ' neighbouring non-cold dwelling become E10 too.
        OverwriteBuildingBridges(sapBridgeType.E10, sapBridgeType.E12, 1) ' Overwrite E10's if in a cold area for E12's
        ' Rule 2 makes both members of a matching P3/P7 pair P8, which the next call then
        ' compares with E7.
        OverwriteBuildingBridges(sapBridgeType.P3, sapBridgeType.P7, 2)
        OverwriteBuildingBridges(sapBridgeType.P8, sapBridgeType.E7, 0)
        OverwriteBuildingBridges(sapBridgeType.E7, sapBridgeType.P4, 3)
        OverwriteBuildingBridges(sapBridgeType.E24, sapBridgeType.E7, 0)
        OverwriteBuildingBridges(sapBridgeType.E24, sapBridgeType.P3, 0)

        ' Rule 4 makes both members of a matching pair P6. The final call compares those P6
        ' bridges with P3.
        OverwriteBuildingBridges(sapBridgeType.E6, sapBridgeType.P1, 4)
        OverwriteBuildingBridges(sapBridgeType.E7, sapBridgeType.P1, 4)

        OverwriteBuildingBridges(sapBridgeType.P6, sapBridgeType.P3, 0)

        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            CleanupDwellingBridges(mySGData.Dwelling(Me1))
            If ErrorState Then Exit For
            ' The second pass works on the types, endpoints and lengths already changed by the
            ' first. Bridges stretched in pass one can therefore absorb further segments. Each
            ' pass ends by turning RBDTVR back into E4, so the second pass sees those bridges
            ' as E4.
            CleanupDwellingBridges(mySGData.Dwelling(Me1))
        Next
    End Sub

    ''' <summary>
    ''' Matches bridges of TrumpBridge or LesserBridge type across different dwellings. A match
    ''' needs lengths within 0.5 and both endpoints within 1, in the same or the reversed
    ''' direction. When one side of a match is the trump type and the other the lesser type,
    ''' SpecialRule decides the result. Rule 0 gives the lesser side the trump type. Rules 2, 3
    ''' and 4 set both sides to P8, E24 and P6 respectively. Matches of the same type are left
    ''' unchanged. With a single dwelling there is nothing to compare, so the routine returns.
    ''' </summary>
    Public Sub OverwriteBuildingBridges(TrumpBridge As sapBridgeType, LesserBridge As sapBridgeType, SpecialRule As Integer)
        Dim ND As Integer = mySGData.NumDwellings
        If ND = 1 Then Exit Sub
        ' For now we must compare every possible pair of dwellings.
        Dim DC = 0
        While DC < ND
            Dim myColdDwel As clsSGDwelling = mySGData.Dwelling(DC)
            ' Under rule 1 only cold-area dwellings are taken on this side, and only non-cold
            ' dwellings on the other.
            If SpecialRule = 1 AndAlso Not myColdDwel.ColdArea Then
                DC += 1 : Continue While
            End If
            '
            Dim coldNB As Integer = myColdDwel.NumBridges()
            Dim cb = 0
            While cb < coldNB
                Dim coldbridge As clsSGBridge = myColdDwel.Bridges(cb)
                '
                If SpecialRule = 1 Then
                    ' Under rule 1, every E11 in a cold dwelling becomes E10 here, before and
                    ' whether or not a partner is found. Every other type, including an
                    ' existing E10, is skipped.
                    If coldbridge.BridgeType = sapBridgeType.E11 Then
                        coldbridge.BridgeType = sapBridgeType.E10
                    Else
                        cb += 1 : Continue While
                    End If
                End If
                If coldbridge.BridgeType <> TrumpBridge AndAlso coldbridge.BridgeType <> LesserBridge Then cb += 1 : Continue While
                '
                Dim NC = 0
                While NC < ND
                    If NC = DC Then
                        NC += 1 : Continue While
                    End If
                    Dim MainDwel As clsSGDwelling = mySGData.Dwelling(NC)
                    If SpecialRule = 1 AndAlso MainDwel.ColdArea Then
                        NC += 1 : Continue While
                    End If
                    '
                    Dim mainNB As Integer = MainDwel.NumBridges()
                    Dim mb = 0
                    While mb < mainNB
                        Dim mainbridge As clsSGBridge = MainDwel.Bridges(mb)
                        If mainbridge.BridgeType <> TrumpBridge AndAlso _
                            mainbridge.BridgeType <> LesserBridge Then
                            mb += 1 : Continue While
                        End If
                        ' Our ultra strict rule is bridge lengths must match before we accept a mutual.
                        If Not IsWithin(0.5, coldbridge.Length, mainbridge.Length) Then mb += 1 : Continue While
                        '
                        If PointIsWithin3D(1, coldbridge.StartPoint, mainbridge.EndPoint) Then
                            If Not PointIsWithin3D(1, coldbridge.EndPoint, mainbridge.StartPoint) Then
                                mb += 1 : Continue While
                            End If
                        ElseIf PointIsWithin3D(1, coldbridge.StartPoint, mainbridge.StartPoint) Then
                            If Not PointIsWithin3D(1, coldbridge.EndPoint, mainbridge.EndPoint) Then
                                mb += 1 : Continue While
                            End If
                        Else
                            mb += 1 : Continue While
                        End If
                        '
                        ' If you are here then you have correctly identified a common bridge in the adjoining dwellings.
                        '
                        If coldbridge.BridgeType = TrumpBridge Then
                            If mainbridge.BridgeType <> TrumpBridge Then
                                If SpecialRule = 2 Then
                                    coldbridge.BridgeType = sapBridgeType.P8
                                    mainbridge.BridgeType = sapBridgeType.P8
                                ElseIf SpecialRule = 3 Then
                                    coldbridge.BridgeType = sapBridgeType.E24
                                    mainbridge.BridgeType = sapBridgeType.E24
                                ElseIf SpecialRule = 4 Then
                                    coldbridge.BridgeType = sapBridgeType.P6
                                    mainbridge.BridgeType = sapBridgeType.P6
                                Else
                                    mainbridge.BridgeType = TrumpBridge
                                End If
                                AddDebugCommentToLogFile("INFO: Overwrote bridges across dwellings")
                            End If
                        Else
                            If mainbridge.BridgeType = TrumpBridge Then
                                If SpecialRule = 2 Then
                                    coldbridge.BridgeType = sapBridgeType.P8
                                    mainbridge.BridgeType = sapBridgeType.P8
                                ElseIf SpecialRule = 3 Then
                                    coldbridge.BridgeType = sapBridgeType.E24
                                    mainbridge.BridgeType = sapBridgeType.E24
                                ElseIf SpecialRule = 4 Then
                                    coldbridge.BridgeType = sapBridgeType.P6
                                    mainbridge.BridgeType = sapBridgeType.P6
                                Else
                                    coldbridge.BridgeType = TrumpBridge
                                End If
                                AddDebugCommentToLogFile("INFO: Overwrote bridges across dwellings")
                            End If
                        End If
                        mb += 1
                    End While
                    NC += 1
                End While
                cb += 1
            End While
            DC += 1
        End While
    End Sub

    ''' <summary>
    ''' Within one dwelling, this demotes the lesser bridge of a trump/lesser pair to
    ''' UncertainBridge. The pair must meet all of these conditions: lengths within tolerance;
    ''' endpoints within tolerance, in the same or the reversed direction; and a shared surface
    ''' object (rule 0) or a shared surface that is a PartyWall (rule 1). A bridge whose two
    ''' surfaces both have BEGuid "NULL GUID" skips the sharing test.
    ''' </summary>
    Public Sub OverwriteDwellingBridges(mydwel As clsSGDwelling, TrumpBridge As sapBridgeType, LesserBridge As sapBridgeType, tolerance As Single, specialRule As Integer)
        Dim numbridges = mydwel.NumBridges()
        Dim b1 = 0
        While b1 < numbridges
            Dim bridge1 = mydwel.Bridges(b1)
            If bridge1.BridgeType <> TrumpBridge AndAlso bridge1.BridgeType <> LesserBridge Then b1 += 1 : Continue While
            Dim b2 = b1 + 1
            While b2 < numbridges
                Dim bridge2 = mydwel.Bridges(b2)
                If bridge2.BridgeType <> TrumpBridge AndAlso bridge2.BridgeType <> LesserBridge Then b2 += 1 : Continue While
                '
                If bridge2.BridgeType = bridge1.BridgeType Then b2 += 1 : Continue While
                If Not IsWithin(tolerance, bridge1.Length, bridge2.Length) Then b2 += 1 : Continue While

                Dim is_bridge As Boolean = False
                Select Case specialRule
                    Case 0
                        If bridge1.GetSurface(0) Is bridge2.GetSurface(0) _
                           OrElse bridge1.GetSurface(0) Is bridge2.GetSurface(1) _
                           OrElse bridge1.GetSurface(1) Is bridge2.GetSurface(0) _
                           OrElse bridge1.GetSurface(1) Is bridge2.GetSurface(1) Then
                            is_bridge = True
                        End If
                    Case 1
                        If (bridge1.GetSurface(0) Is bridge2.GetSurface(0) _
                            AndAlso bridge1.GetSurface(0).DetailedType = sapDetailedType.PartyWall) _
                           OrElse (bridge1.GetSurface(0) Is bridge2.GetSurface(1) _
                                   AndAlso bridge1.GetSurface(0).DetailedType = sapDetailedType.PartyWall) _
                           OrElse (bridge1.GetSurface(1) Is bridge2.GetSurface(0) _
                                   AndAlso bridge1.GetSurface(1).DetailedType = sapDetailedType.PartyWall) _
                           OrElse (bridge1.GetSurface(1) Is bridge2.GetSurface(1) _
                                   AndAlso bridge1.GetSurface(1).DetailedType = sapDetailedType.PartyWall) Then
                            is_bridge = True
                        End If
                End Select
                ' Make sure bridge membership rules are over-ridden when bridge is either side of a blank hole.
                ' (Blank holes are polluting this process).
                Dim totally_blank As Boolean = False
                If bridge1.GetSurface(0).BEGuid = "NULL GUID" AndAlso bridge1.GetSurface(1).BEGuid = "NULL GUID" Then totally_blank = True
                If bridge2.GetSurface(0).BEGuid = "NULL GUID" AndAlso bridge2.GetSurface(1).BEGuid = "NULL GUID" Then totally_blank = True
                If totally_blank Then is_bridge = True
                ' We can only proceed if "bridge-ness" is established (well apart from the blank hole business).
                If Not is_bridge Then b2 += 1 : Continue While
                '
                If PointIsWithin3D(tolerance, bridge1.StartPoint, bridge2.EndPoint) Then
                    If Not PointIsWithin3D(tolerance, bridge1.EndPoint, bridge2.StartPoint) Then
                        b2 += 1 : Continue While
                    End If
                ElseIf PointIsWithin3D(tolerance, bridge1.StartPoint, bridge2.StartPoint) Then
                    If Not PointIsWithin3D(tolerance, bridge1.EndPoint, bridge2.EndPoint) Then
                        b2 += 1 : Continue While
                    End If
                Else
                    b2 += 1 : Continue While
                End If
                '
                ' If you are here then you have correctly identified a common bridge in the dwelling.
                '
                If bridge1.BridgeType = TrumpBridge Then
                    If bridge2.BridgeType = TrumpBridge Then
                        DBGMSG("Unexpected bridge combo")
                    Else
                        bridge2.BridgeType = sapBridgeType.UncertainBridge
                    End If
                Else
                    If bridge2.BridgeType = TrumpBridge Then
                        bridge1.BridgeType = sapBridgeType.UncertainBridge
                    Else
                        DBGMSG("Unexpected bridge combo")
                    End If
                End If
                ' This pushes b2 past the end, so each bridge1 demotes at most one partner.
                b2 = numbridges
                '
            End While
            b1 += 1
        End While

    End Sub

    Public Sub CleanupDwellingBridges(mydwel As clsSGDwelling)


        ' Avoid multiple accounting of bridges 
        ' OverwriteDwellingBridges(mydwel, TrumpBridge, LesserBridge, tolerance, specialRules ....)
        '
        OverwriteDwellingBridges(mydwel, sapBridgeType.P2, sapBridgeType.P3, 1, 1)
        OverwriteDwellingBridges(mydwel, sapBridgeType.E11, sapBridgeType.E6, 0.5, 0)
        OverwriteDwellingBridges(mydwel, sapBridgeType.E11, sapBridgeType.E7, 0.5, 0)
        OverwriteDwellingBridges(mydwel, sapBridgeType.E19, sapBridgeType.E6, 0.5, 0)
        OverwriteDwellingBridges(mydwel, sapBridgeType.E21, sapBridgeType.E6, 0.5, 0)
        OverwriteDwellingBridges(mydwel, sapBridgeType.E24, sapBridgeType.P2, 0.5, 0)

        ' Bridge aggregation
        ' Look at every bridge for the dwelling to find multiple bridges across the same edge.
        Dim H As Integer = 0, M As Integer = mydwel.NumBridges()
        ' Bridges that are ignored or have no StartPoint never take part in aggregation, on
        ' either side of a pair.
        While H < M
            Dim Bridge1 = mydwel.Bridges(H)
            If Bridge1.Ignore OrElse Bridge1.StartPoint Is Nothing Then H += 1 : Continue While
            Dim F As Integer = H + 1
            While F < M
                Dim Bridge2 = mydwel.Bridges(F)
                If Bridge2.Ignore OrElse Bridge2.StartPoint Is Nothing Then F += 1 : Continue While
                If Bridge1.BridgeType <> Bridge2.BridgeType Then F += 1 : Continue While
                '
                ' OK - so both bridges have the same type. Are they the same bridge?
                Dim method As Integer = 0
                ' The method codes are as follows. 0: both ends lie within 0.05, so this is
                ' the same segment and is not joined. 1: the starts lie within 0.5 but the
                ' segments are not the same. 2: Bridge1's start is near Bridge2's end. 3:
                ' Bridge1's end is near Bridge2's start. 4: Bridge1's end is near Bridge2's
                ' end. When no ends are near, method also stays 0 and the pair is skipped.
                If PointIsWithin3D(0.5, Bridge1.StartPoint, Bridge2.StartPoint) Then
                    If PointIsWithin3D(0.05, Bridge1.StartPoint, Bridge2.StartPoint) AndAlso PointIsWithin3D(0.05, Bridge1.EndPoint, Bridge2.EndPoint) Then
                        method = 0
                    Else
                        method = 1
                    End If
                ElseIf PointIsWithin3D(0.5, Bridge1.StartPoint, Bridge2.EndPoint) Then
                    method = 2
                ElseIf PointIsWithin3D(0.5, Bridge1.EndPoint, Bridge2.StartPoint) Then
                    method = 3
                ElseIf PointIsWithin3D(0.5, Bridge1.EndPoint, Bridge2.EndPoint) Then
                    method = 4
                End If
                If method = 0 Then F += 1 : Continue While
                '
                ' At this moment a bridge identification has been refined by joining two parts of the same bridge.
                '
                Dim PosA(1, 2) As Single, PosB(1, 2) As Single
                For i1 = 0 To 2
                    ' PosA mirror the coords of the first bridge
                    PosA(0, i1) = Bridge1.StartPoint(i1) : PosA(1, i1) = Bridge1.EndPoint(i1)
                    ' PosB mirror the coords of the second bridge
                    PosB(0, i1) = Bridge2.StartPoint(i1) : PosB(1, i1) = Bridge2.EndPoint(i1)
                Next
                ' We really shouldn't be coming in here with non-parallel bridges, but if we do just jump out as the maths is different for the parallel/non-parallel cases.
                If Not LinesAreParallel(PosA, PosB, False) AndAlso Not LinesAreParallel(PosA, PosB, True) Then F += 1 : Continue While
                ' OK - so they are parallel. Update the winning bridge start/end points.
                '
                ' Overwrite losing bridge
                If Bridge1.GetSurface(0) Is Bridge2.GetSurface(0) Then
                    If Bridge1.GetSurface(1) Is Bridge2.GetSurface(1) Then
                        Bridge2.Ignore = True
                    End If
                ElseIf Bridge1.GetSurface(0) Is Bridge2.GetSurface(1) AndAlso Bridge1.GetSurface(1) Is Bridge2.GetSurface(0) Then
                    Bridge2.Ignore = True
                End If
                ' Bridge2 is absorbed only if the two bridges join the same two surfaces, in
                ' either order, or if either bridge lies between two "NULL GUID" surfaces.
                ' Otherwise a parallel, touching pair stays separate.
                If Bridge1.GetSurface(0).BEGuid = "NULL GUID" AndAlso Bridge1.GetSurface(1).BEGuid = "NULL GUID" Then
                    Bridge2.Ignore = True
                End If
                If Bridge2.GetSurface(0).BEGuid = "NULL GUID" AndAlso Bridge2.GetSurface(1).BEGuid = "NULL GUID" Then
                    Bridge2.Ignore = True
                End If
                '
                If Bridge2.Ignore Then
                    Bridge1.Length += Bridge2.Length
                    ' Bridge1 is stretched to Bridge2's far end and takes its length. Example:
                    ' Bridge1 runs (0,0,0)-(2,0,0) and Bridge2 runs (2,0,0)-(5,0,0). That is
                    ' method 3, so Bridge1 becomes (0,0,0)-(5,0,0) with length 2 + 3 = 5.
                    Select Case method
                        Case 1 : Bridge1.StartPoint = Bridge2.EndPoint
                        Case 2 : Bridge1.StartPoint = Bridge2.StartPoint
                        Case 3 : Bridge1.EndPoint = Bridge2.EndPoint
                        Case 4 : Bridge1.EndPoint = Bridge2.StartPoint
                    End Select
                End If
                F += 1
            End While
            H += 1
        End While
        '
        ' Final bridge cleanup activity - ditching the most trivial bridges and restoring temporary bridge types.
        '
        H = 0 : M = mydwel.NumBridges
        While H < M
            Dim myBridge = mydwel.Bridges(H)
            If myBridge.Ignore Then H += 1 : Continue While
            If myBridge.StartPoint Is Nothing Then H += 1 : Continue While
            ' Bridges shorter than 0.1 are only flagged Ignore. They stay in the list, so
            ' bridge indices do not shift.
            If myBridge.Length < 0.1 Then myBridge.Ignore = True : AddDebugCommentToLogFile("INFO: Hid a short bridge from the list")
            ' RBDTVR exists only between DetermineDwellingBridges, which splits MultiE4E4, and
            ' this point. It keeps the duplicate E4 distinct from the first E4 in the
            ' overwrite and aggregation steps above.
            If myBridge.BridgeType = sapBridgeType.RBDTVR Then myBridge.BridgeType = sapBridgeType.E4
            H += 1
        End While

    End Sub

    Public Sub CollectAllStoreyDimensions()
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            CollectDwellingStoreyDimensions(mySGData.Dwelling(Me1))
        Next
    End Sub

    Public Sub CollectDwellingStoreyDimensions(mydwel As clsSGDwelling)

        Dim nsurfs = mydwel.NumSurfaces()
        For sc = 0 To nsurfs - 1
            Dim mySurf = mydwel.Surface(sc)
            If mySurf.Ignore Then Continue For
            '
            Dim myEK As clsElementKey = Nothing
            For Each ek As clsElementKey In myElementKeyRing
                If ek.GUID = mySurf.BEGuid Then
                    myEK = ek
                    Exit For
                End If
            Next
            ' The element key is needed only to confirm the surface's building element exists.
            ' A missing key stops the collection.
            If myEK Is Nothing Then ErrorAndExit("Data handling error: Failed to find building element.") : Exit Sub
            '
            If mySurf.DetailedType = sapDetailedType.GroundFloor _
                OrElse mySurf.DetailedType = sapDetailedType.InternalFloor _
                OrElse mySurf.DetailedType = sapDetailedType.PartyFloor _
                OrElse mySurf.DetailedType = sapDetailedType.AirExposedFloor _
                OrElse mySurf.DetailedType = sapDetailedType.ColdLinkFloor Then

                ' If the detailed type is a floor then add the area to the appropriate storey.
                mySurf.VH.PurgeRedundant()
                ' Make sure the floor area is up to date.
                mySurf.RefreshTwoDPoly()
                Dim mySurfaceArea As Single = Area2DPoly(mySurf.VH.TwoDPoly())
                ' Deduct the area of any holes in the floor.
                If mySurf.NumHoles > 0 Then
                    For hi574 = 0 To mySurf.NumHoles() - 1
                        Dim holepoly As clsFlatPolygon = TwoDPolyFromVH(mySurf.Holes(hi574))
                        mySurfaceArea -= Area2DPoly(holepoly)
                        If mySurfaceArea <= 0 Then
                            ErrorAndExit("Failed to analyse surface.")
                        End If
                    Next
                End If

                ' Sloping floors are logged but still added to the storey.
                If mySurf.Inclination <> 0 AndAlso mySurf.Inclination <> 180 Then
                    AddCommentToLogFile("Found a sloping floor with an inclination of " & mySurf.Inclination & " degrees.")
                End If

                ' Floor areas go to the surface's own ParentStorey.
                Dim myStorey As clsSGStorey = mySurf.ParentStorey
                myStorey.FloorArea += mySurfaceArea
                ' Volume is re-derived after every floor is added, using the storey's mean
                ' ceiling height from CompileSurveyData. Example: MeanCeilHt 2.4 with floors
                ' of 30 and 20 gives FloorArea 50 and Volume 120.
                myStorey.Volume = myStorey.FloorArea * myStorey.MeanCeilHt
            End If

        Next

    End Sub

    Public Sub ResolveAllInternalFloorBridges()
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            ResolveDwellingInternalFloorBridges(mySGData.Dwelling(Me1))
        Next
    End Sub

    Public Sub MergeAllWindowPerimeters()
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            MergeDwellingWindowPerimeters(mySGData.Dwelling(Me1))
        Next
    End Sub

    ''' <summary>
    ''' Passes repeat until none merges anything. Doors and ignored windows never merge.
    ''' </summary>
    Public Sub MergeDwellingWindowPerimeters(myDwel As clsSGDwelling)

        ' Compares all pairs of windows in the dwelling and merges them 
        Dim Repeat As Boolean
        Do
            Repeat = False
            For H = 0 To myDwel.NumSurfaces - 1
                Dim Surf As clsSGSurface = myDwel.Surface(H)
                Dim M As Single = Surf.NumWindows
                Dim W1 As Single = 0
                While W1 < M
                    Dim Win1 As clsSGWindow = Surf.Windows(W1)
                    If Win1.Ignore OrElse Win1.IsDoor() Then W1 += 1 : Continue While
                    Dim W2 As Single = W1 + 1

                    While W2 < M
                        Dim Win2 As clsSGWindow = Surf.Windows(W2)
                        If Win2.Ignore OrElse Win2.IsDoor() Then W2 += 1 : Continue While

                        Dim VL As Integer = 0
                        While VL < Win1.VH.NumVerts
                            Dim Line1(,) As Single = GetLineFromVH(Win1.VH, VL)
                            Dim VL2 As Integer = 0
                            Dim NumVerts2 As Integer = CInt(Win2.VH.NumVerts)
                            While VL2 < NumVerts2
                                Dim Line2(,) As Single = GetLineFromVH(Win2.VH, VL2)
                                ' When edges overlap, Win2 is absorbed into Win1 and wiped.
                                ' Scanning then restarts with another pass.
                                If LinesAreColinearWithOverlap(Line1, Line2) Then
                                    ' Eliminate the victim entirely by moving the vertices of the victim to the winner.
                                    Win1.VH.Assimilate(Win2.VH, VL, VL2)
                                    Win2.Wipe()
                                    '
                                    Repeat = True
                                    ' If the vertices have assimilated then the remaining vertices need to be examined again from scratch
                                    VL = Win1.VH.NumVerts + 99999 ' Skip out of the other loops
                                    VL2 = NumVerts2 + 1
                                    W2 = M + 1 ' Skip out of this loop
                                End If
                                VL2 += 1
                            End While
                            VL += 1
                        End While
                        W2 += 1
                    End While
                    W1 += 1
                End While
            Next
        Loop While Repeat ' loop if something happened above
    End Sub

    Public Sub MergeAllBridges()
        ' This addresses merging bridges where the bridge comes from different sources,
        ' i.e. this is summarising output to make it more flexible to the user.
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            MergeDwellingBridges(mySGData.Dwelling(Me1))
        Next
    End Sub

    ''' <summary>
    ''' Only Description and BridgeType are compared. The kept bridge keeps its own endpoints
    ''' and only its length grows. Example: 2.0 + 3.5 gives 5.5.
    ''' </summary>
    Public Sub MergeDwellingBridges(myDwel As clsSGDwelling)
        ' Add together the lengths of bridges with the same description and type.
        Dim b1 As Integer = 0
        Dim M As Integer = myDwel.NumBridges
        While b1 < M
            Dim B1Bridge As clsSGBridge = myDwel.Bridges(b1)
            If B1Bridge.Ignore Then b1 += 1 : Continue While
            Dim b2 As Integer = b1 + 1
            While b2 < M
                Dim B2Bridge As clsSGBridge = myDwel.Bridges(b2)
                If B2Bridge.Ignore Then b2 += 1 : Continue While
                '
                If B2Bridge.Description = B1Bridge.Description AndAlso B2Bridge.BridgeType = B1Bridge.BridgeType Then
                    ' Add the length to the kept bridge and ignore the duplicate bridge
                    B1Bridge.Length += B2Bridge.Length
                    B2Bridge.Ignore = True
                End If
                '
                ' Step to next B2
                b2 += 1
            End While
            ' Step to next B1
            b1 += 1
        End While
    End Sub

    Public Sub FindAllWindowBridges()
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            FindDwellingWindowBridges(mySGData.Dwelling(Me1))
        Next
    End Sub

    Public Sub CheckAllPartyWalls()
        ' Link surfaces appear as 2 surfaces, one in each zone, so we have to run through the
        ' dwelling looking to see if a matching surface exists. When we find a match both
        ' surfaces have their detailed type changed which then forms a basis for analysis
        ' routine selection.

        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            CheckDwellingPartyWalls(mySGData.Dwelling(Me1))
        Next

    End Sub

    ''' <summary>
    ''' Both faces of a link carry swapped ZoneSurfaceGUID1/ZoneSurfaceGUID2. When both faces
    ''' belong to this dwelling, they become internal surfaces.
    ''' </summary>
    Public Sub CheckDwellingPartyWalls(mydwel As clsSGDwelling)
        ' Work through all the link surfaces in this dwelling. Where the matching surface is also found in this
        ' dwelling, the pair is internal to the dwelling and is converted to internal walls, floors and ceilings.
        Dim mysurfs As Integer = mydwel.NumSurfaces
        Dim mi = 0
        While mi < mysurfs
            Dim mySurf As clsSGSurface = mydwel.Surface(mi)
            If mySurf.Ignore Then mi += 1 : Continue While
            ' An upward-facing party floor is renamed PartyCeiling before matching, so the
            ' Select below sees it under that type.
            If mySurf.SurfType <> sapSurfType.ColdLink Then mi += 1 : Continue While
            ' An upward facing party floor is a party ceiling.
            If mySurf.Inclination = 0 AndAlso mySurf.DetailedType = sapDetailedType.PartyFloor Then
                mySurf.DetailedType = sapDetailedType.PartyCeiling
            End If
            '
            Dim njsurfs As Integer = mydwel.NumSurfaces
            Dim nj = 0
            While nj < njsurfs
                If nj = mi Then nj += 1 : Continue While
                Dim jSurf As clsSGSurface = mydwel.Surface(nj)
                If jSurf.Ignore Then nj += 1 : Continue While
                ' The partner may be a ColdLink, or an Interior surface that was converted
                ' earlier.
                If jSurf.SurfType <> sapSurfType.ColdLink AndAlso jSurf.SurfType <> sapSurfType.Interior Then nj += 1 : Continue While

                'Does the link surface match the target surface?
                If mySurf.ZoneSurfaceGUID1 = jSurf.ZoneSurfaceGUID2 AndAlso mySurf.ZoneSurfaceGUID2 = jSurf.ZoneSurfaceGUID1 Then
                    Select Case mySurf.DetailedType
                        Case sapDetailedType.PartyWall, sapDetailedType.PartyWallRoof
                            mySurf.SurfType = sapSurfType.Interior
                            mySurf.DetailedType = sapDetailedType.InternalWall
                            jSurf.SurfType = sapSurfType.Interior
                            jSurf.DetailedType = sapDetailedType.InternalWall
                            Exit While

                        Case sapDetailedType.PartyFloor, sapDetailedType.PartyCeiling, sapDetailedType.PartyCeilingRoof
                            ' The downward face (inclination 180) is the floor and its partner
                            ' is the ceiling. Any other inclination is an error.
                            If mySurf.Inclination = 180 Then
                                mySurf.SurfType = sapSurfType.Interior
                                mySurf.DetailedType = sapDetailedType.InternalFloor
                                jSurf.SurfType = sapSurfType.Interior
                                jSurf.DetailedType = sapDetailedType.InternalCeiling
                            ElseIf mySurf.Inclination = 0 Then
                                mySurf.SurfType = sapSurfType.Interior
                                mySurf.DetailedType = sapDetailedType.InternalCeiling
                                jSurf.SurfType = sapSurfType.Interior
                                jSurf.DetailedType = sapDetailedType.InternalFloor
                            Else
                                ErrorAndExit("Found a non-horizontal party floor.") : Exit Sub
                            End If
                            ' Each face records the other face's storey.
                            jSurf.LinkStoreyIndex = mySurf.StoreyIndex
                            mySurf.LinkStoreyIndex = jSurf.StoreyIndex
                            Exit While
                        Case Else
                            ErrorAndExit("Found an unexpected party surface.") : Exit Sub
                    End Select
                End If
                nj += 1
            End While

            ' If you are here with a link wall whose counterpart wasn't found, but which links to
            ' a zone of this same dwelling, then it is treated as an internal wall.
            '
            If mySurf.SurfType = sapSurfType.ColdLink Then
                If mySurf.DetailedType = sapDetailedType.PartyWall OrElse mySurf.DetailedType = sapDetailedType.PartyWallRoof Then
                    For JI2 = 0 To mydwel.NumZoneGUIDs - 1
                        ' A party wall without a partner counts as internal if its
                        ' LinkZoneGUID is one of this dwelling's zones.
                        If mydwel.ZoneGUIDs(JI2) = mySurf.LinkZoneGUID Then
                            mySurf.SurfType = sapSurfType.Interior
                            mySurf.DetailedType = sapDetailedType.InternalWall
                            DBGIMPORTANT("Identified an internal link wall for which no matching surface could be found.")
                            Exit For
                        End If
                    Next
                End If
            End If
            '
            mi += 1
        End While

    End Sub

    Public Sub RemoveAllInternalFloors()
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            RemoveDwellingInternalFloors(mySGData.Dwelling(Me1))
        Next
    End Sub

    Public Sub RemoveDwellingInternalFloors(mydwel As clsSGDwelling)
        ' Note that this task does in fact remove ALL internal floors and ceilings.
        Dim mSS As Integer = mydwel.NumSurfaces
        Dim mi = 0
        Dim redo As Boolean
        ' Passes repeat until one finds no non-ignored internal floor or ceiling.
        ' RemoveInternalFloor must therefore ignore or retype each such surface, or the loop
        ' never ends. mSS is read once, so surfaces added during a pass are not examined.
        Do
            redo = False
            mi = 0
            While (mi < mSS)
                Dim mysurf As clsSGSurface = mydwel.Surface(mi)
                If mysurf.Ignore Then mi += 1 : Continue While
                '
                If mysurf.DetailedType = sapDetailedType.InternalCeiling OrElse mysurf.DetailedType = sapDetailedType.InternalFloor Then
                    RemoveInternalFloor(mydwel, mysurf.StoreyIndex, mysurf.LinkStoreyIndex, mysurf.BEGuid)
                    If ErrorState Then Exit Sub
                    redo = True
                End If
                mi += 1
            End While
        Loop While redo
    End Sub

    ''' <summary>
    ''' This returns at the first crossing, with crossX and crossY set for it. Downward-facing
    ''' (inclination 180) surfaces are skipped.
    ''' </summary>
    Public Function TestForCrossingCeilingFootprint(surfCol As Collection, edge(,) As Single, ByRef crossX As Single, ByRef crossY As Single) As Boolean
        Dim mysurf As clsSGSurface
        For Each mysurf In surfCol
            If mysurf.Inclination <> 180 Then
                Dim vertex As Integer = 0
                While vertex < mysurf.VH.NumVerts
                    Dim vertedge(,) As Single = GetLineFromVH(mysurf.VH, vertex)
                    If EdgesCross(edge, vertedge, crossX, crossY) Then Return True
                    vertex += 1
                End While
            End If
        Next
        Return False
    End Function

    Public Sub CollectAllInternalFloorCeilingAreas()
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            CollectDwellingInternalFloorCeilingAreas(mySGData.Dwelling(Me1))
        Next
    End Sub

    Public Sub CollectDwellingInternalFloorCeilingAreas(myDwel As clsSGDwelling)
        For sc = 0 To myDwel.NumSurfaces - 1
            Dim mysurf As clsSGSurface = myDwel.Surface(sc)
            If mysurf.Ignore Then Continue For
            If mysurf.DetailedType <> sapDetailedType.InternalCeiling AndAlso mysurf.DetailedType <> sapDetailedType.InternalFloor Then Continue For
            mysurf.RefreshTwoDPoly()
            '
            Dim myEK As clsElementKey = Nothing
            For Each ek As clsElementKey In myElementKeyRing
                If ek.GUID = mysurf.BEGuid Then
                    myEK = ek
                    Exit For
                End If
            Next
            If myEK Is Nothing Then ErrorAndExit("Data handling error: Didn't find building element.") : Exit Sub
            ' Only InternalFloor is accepted from IdentifyHLType here. Upward-facing surfaces
            ' are booked as InternalCeiling, and any other type stops the collection.
            Dim myHT As sapHeatLossType = IdentifyHLType(myEK.SAPType, mysurf.SurfType)
            ' Sometimes SAP identifes exposed ceilings as of floor type - check the inclination to find the real story.
            If myHT = sapHeatLossType.InternalFloor Then
                If mysurf.Inclination = 0 Then
                    myHT = sapHeatLossType.InternalCeiling
                End If
            Else
                ErrorAndExit("Data handling error: Unexpected behavious while analysing internal floors.") : Exit Sub
            End If


            Dim myHLEl As clsSGHeatLossElement = myDwel.FindHLElement(myHT, myEK.Name)
            Dim myArea As Single = Area2DPoly(mysurf.VH.TwoDPoly)
            ' Take away the area of any holes in this surface.
            If mysurf.NumHoles > 0 Then
                For i As Integer = 0 To mysurf.NumHoles - 1
                    Dim holepoly As clsFlatPolygon = TwoDPolyFromVH(mysurf.Holes(i))
                    ' *** This may mean we are deducting chunks of the ceiling rather than floor – but such a case 
                    ' is rare, so we deduct the whole thing which is at least an order of magnitude better than deducting 
                    ' the whole space.
                    myArea -= Area2DPoly(holepoly)
                    If myArea <= 0 Then
                        ErrorAndExit("Failed to analyse surface.")
                    End If
                Next
            End If
            If myHLEl IsNot Nothing Then
                myHLEl.GrossArea += myArea
            Else
                ' Create a new heat loss element if one doesn't already exist.
                myHLEl = New clsSGHeatLossElement()
                myHLEl.GrossArea = myArea
                myHLEl.Name = myEK.Name
                myHLEl.HLType = myHT
                myHLEl.UValue = myEK.UValue
                myHLEl.KappaValue = myEK.KappaValue
                myDwel.AddHLElementLast(myHLEl)
            End If
        Next

    End Sub

    Public Sub MergeAllSurfaces(StoreyBEFilter As Boolean)
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            MergeDwellingSurfaces(mySGData.Dwelling(Me1), StoreyBEFilter)
        Next
    End Sub

    Public Sub MergeDwellingSurfaces(mydwel As clsSGDwelling, StoreyBEFilter As Boolean)
        Dim NumSurfs As Integer = mydwel.NumSurfaces()
        Dim m1 As Integer
        Dim m2 As Integer
        Dim hit As Boolean
        Dim PackHit As Boolean = False

        '
        Do
            m1 = 0
            hit = False
            While m1 < NumSurfs
                Dim Surf As clsSGSurface = mydwel.Surface(m1)
                If Surf.Ignore Then m1 += 1 : Continue While

                m2 = m1 + 1
                While (m2 < NumSurfs)
                    Dim polySurf As clsSGSurface = mydwel.Surface(m2)
                    ' It's possible when party floors and walls are removed that they link two surfaces to the MAIN storey but they only have VERTICES on the LINK storey
                    ' If we don't identify this fact then the two will never merge. In such a case we need to ignore the storey matching aspect.
                    If polySurf.Ignore Then m2 += 1 : Continue While
                    '
                    If StoreyBEFilter Then
                        ' With StoreyBEFilter set, only surfaces of the same storey and
                        ' building element merge. AnalyseSurveyData passes False, so there
                        ' only detailed type, orientation and inclination (each within 0.1)
                        ' have to agree.
                        If polySurf.StoreyIndex <> Surf.StoreyIndex Then m2 += 1 : Continue While
                        If polySurf.BEGuid <> Surf.BEGuid Then m2 += 1 : Continue While
                    End If
                    '
                    If Surf.DetailedType = polySurf.DetailedType _
                        AndAlso IsWithin(0.1, Surf.Orientation, polySurf.Orientation) _
                        AndAlso IsWithin(0.1, Surf.Inclination, polySurf.Inclination) Then
                        Dim v1 As Integer = 0
                        While v1 < Surf.VH.NumVerts()
                            ' Edges shorter than 0.01 are skipped on both surfaces, so
                            ' near-zero slivers never trigger a merge.
                            Dim Line1(,) As Single = GetLineFromVH(Surf.VH, v1)
                            ' We can get very thin edges created which need to be skipped here.
                            If LineLength(Line1) < 0.01 Then v1 += 1 : Continue While
                            ' base line is ok
                            Dim v2 As Integer = 0
                            Dim NumVerts2 As Integer = CInt(polySurf.VH.NumVerts())
                            While v2 < NumVerts2
                                Dim Line2(,) As Single = GetLineFromVH(polySurf.VH, v2)
                                ' I think moderately small lines at this stage of processing are good clue as to problems elsewhere.
                                If LineLength(Line2) < 0.01 Then v2 += 1 : Continue While

                                ' Two edges merge when they overlap along a line, when they
                                ' run between the same points in opposite directions within
                                ' 0.1, or, once PackHit is on, when they touch at one reversed
                                ' end within 0.2.
                                If LinesAreColinearWithOverlap(Line1, Line2) _
                                OrElse LineEndsMatch(Line1, Line2, 0.1) _
                                OrElse (PackHit AndAlso LinesAreColinearWithOverlapAndOneMatch(Line1, Line2, 0.2)) Then
                                    ' eliminate the target entirely by moving vertices from the target to the source.
                                    Surf.VH.Assimilate(polySurf.VH, v1, v2)
                                    If ErrorState Then Exit Sub

                                    Surf.HasMerged = True
                                    If polySurf.AdjustedForIntWalls Then Surf.AdjustedForIntWalls = True
                                    If Surf.Inclination = 90 Then
                                        Surf.VH.SmoothOutWallVH(Surf.Orientation)
                                        ' FillSurfaceCracks is used only for surfaces flagged
                                        ' AdjustedForIntWalls and only without the
                                        ' storey/element filter. Otherwise the outline is
                                        ' purged, snapped with Magnetise(0.1) and purged
                                        ' again.
                                        If Surf.AdjustedForIntWalls AndAlso Not StoreyBEFilter Then
                                            FillSurfaceCracks(Surf)
                                        Else
                                            Surf.VH.PurgeRedundant()
                                            Surf.VH.Magnetise(0.1)
                                            Surf.VH.PurgeRedundant()
                                        End If
                                        '
                                        ' Sometimes a surface has been downgraded to a thin line after the vertex merge.
                                        ' In such a case ignore this new surface in case something larger comes along this time, or in a subsequent call to this routine.
                                        If Surf.VH.NumVerts() < 3 Then v2 = NumVerts2 + 1 : m2 = NumSurfs + 1 : v1 = 99999 : polySurf.Wipe() : Continue While

                                        ' Modify the VH so it corresponds with the actual vertices that make up the surface.
                                        If Not DisentangleVH(Surf.VH, True) Then
                                            ' If we can't disentangle then fill the gaps and try it again in reverse.
                                            FillSurfaceCracks(Surf)
                                            DisentangleVH(Surf.VH, False)
                                        End If

                                        ' Glean all coplanar verts.
                                        Surf.VH.PurgeRedundant()
                                    Else
                                        If Surf.AdjustedForIntWalls AndAlso Not StoreyBEFilter Then
                                            FillSurfaceCracks(Surf)
                                        End If
                                    End If
                                    ' Transfer windows and doors, then ditch the polySurf surface
                                    For wi = 0 To polySurf.NumWindows() - 1
                                        Surf.AddWindowLast(polySurf.Windows(wi))
                                    Next
                                    polySurf.Wipe()
                                    ' After a merge the loop variables below are pushed past
                                    ' their ends. The merged outline is then re-examined from
                                    ' scratch on the next pass, because hit forces another
                                    ' pass.
                                    hit = True
                                    ' If the vertices have assimilated then the remaining vertices need to be examined again from scratch
                                    v1 = Surf.VH.NumVerts + 99999 : v2 = NumVerts2 + 1
                                    ' iterate m2 to stop the outer loop
                                    m2 = NumSurfs + 1
                                End If
                                v2 += 1
                            End While
                            v1 += 1
                        End While
                    End If
                    m2 += 1
                End While
                ' Ditch small surfaces 
                If Surf.VH.NumVerts < 3 Then Surf.Wipe()
                m1 += 1
            End While
            ' Merging runs in two phases. Passes repeat while any merge happens, using the
            ' strict tests. The first pass that merges nothing turns PackHit on and forces one
            ' more pass in which LinesAreColinearWithOverlapAndOneMatch at 0.2 is also
            ' allowed. The loop ends when a pass with PackHit on merges nothing. PackHit is
            ' never turned off again.
            If Not PackHit AndAlso Not hit Then
                PackHit = True
                hit = True
            End If

        Loop While hit

    End Sub

    Public Sub CollectAllSurfaceAreas()
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            CollectDwellingSurfaceAreas(mySGData.Dwelling(Me1))
        Next
    End Sub

    ''' <summary>
    ''' Every surface area here has its holes deducted separately. This runs before
    ''' ExcavateAllHoles, while the outlines are still plain perimeters.
    ''' </summary>
    Public Sub CollectDwellingSurfaceAreas(myDwel As clsSGDwelling)
        ' Do this BEFORE extra storey surfaces is called. The extra storeys need to match the sort of order as 
        ' CollectDwellingSurfaceAreas when it collapses the extra surfaces onto the master storey.

        Dim NumSurfs As Integer = myDwel.NumSurfaces
        Dim mj = 0
        While mj < NumSurfs
            '
            Dim mj_Surf As clsSGSurface = myDwel.Surface(mj)
            If mj_Surf.Ignore Then mj += 1 : Continue While
            mj_Surf.VH.PurgeRedundant() ' Don't keep redundant shapes.

            ' A surface that purges down to fewer than 3 vertices is wiped and contributes no
            ' area.
            If mj_Surf.VH.NumVerts < 3 Then mj_Surf.Wipe() : mj += 1 : Continue While

            ' Get the area of the surface
            mj_Surf.RefreshTwoDPoly()
            If ErrorState Then Exit Sub

            ' Find the building element via the guid.
            Dim myEK As clsElementKey = Nothing
            For Each ek As clsElementKey In myElementKeyRing
                If ek.GUID = mj_Surf.BEGuid Then
                    myEK = ek
                    Exit For
                End If
            Next
            If myEK Is Nothing Then ErrorAndExit("Data handling error: Didn't find building element.") : Exit Sub
            '
            Dim mySurfaceArea As Single = Area2DPoly(mj_Surf.VH.TwoDPoly)
            ' Exterior wall can have a small window hole that needs to be deducted.
            If mj_Surf.NumHoles > 0 Then
                For i As Integer = 0 To mj_Surf.NumHoles - 1
                    Dim holepoly As clsFlatPolygon = TwoDPolyFromVH(mj_Surf.Holes(i))
                    mySurfaceArea -= Area2DPoly(holepoly)
                    If mySurfaceArea <= 0 Then
                        ErrorAndExit("Failed to analyse surface.")
                    End If
                Next i
            End If
            '
            Dim myHT As sapHeatLossType = IdentifyHLType(myEK.SAPType, mj_Surf.SurfType)
            'Change the heat loss type of horizontal party surfaces 
            If mj_Surf.Inclination = 0 Then
                ' Upward-facing horizontal surfaces are booked under the ceiling form of the
                ' party, internal or cold-link floor type, so floors and ceilings total
                ' separately.
                If myHT = sapHeatLossType.PartyFloor Then
                    myHT = sapHeatLossType.PartyCeiling
                ElseIf myHT = sapHeatLossType.InternalFloor Then
                    myHT = sapHeatLossType.InternalCeiling
                ElseIf myHT = sapHeatLossType.ColdLinkFloor Then
                    myHT = sapHeatLossType.ColdLinkCeiling
                End If
            End If
            '
            Dim myHLEl As clsSGHeatLossElement = myDwel.FindHLElement(myHT, myEK.Name)
            If myHLEl IsNot Nothing Then
                ' Add to the heat loss element
                myHLEl.GrossArea += mySurfaceArea
                For wi1 = 0 To mj_Surf.NumWindows() - 1
                    myHLEl.OpeningArea += mj_Surf.Windows(wi1).TotalArea()
                Next
            Else
                ' Create a new heat loss element
                myHLEl = New clsSGHeatLossElement()
                myHLEl.GrossArea = mySurfaceArea
                myHLEl.Name = myEK.Name
                myHLEl.HLType = myHT
                ' Party and cold-link elements take the element key's UValueInternal. All
                ' other elements take UValue.
                If myHLEl.HLType = sapHeatLossType.PartyWall OrElse _
                    myHLEl.HLType = sapHeatLossType.PartyFloor OrElse _
                    myHLEl.HLType = sapHeatLossType.PartyCeiling OrElse _
                    myHLEl.HLType = sapHeatLossType.ColdLinkWall OrElse _
                    myHLEl.HLType = sapHeatLossType.ColdLinkFloor OrElse _
                    myHLEl.HLType = sapHeatLossType.ColdLinkCeiling Then
                    myHLEl.UValue = myEK.UValueInternal
                Else
                    myHLEl.UValue = myEK.UValue
                End If
                myHLEl.KappaValue = myEK.KappaValue
                ' Add windows to the heat loss element
                myHLEl.OpeningArea = 0
                For wi1 = 0 To mj_Surf.NumWindows() - 1
                    myHLEl.OpeningArea += mj_Surf.Windows(wi1).TotalArea()
                Next

                ' Add the heat loss element to the heat loss element list
                myDwel.AddHLElementLast(myHLEl)
            End If
            ' Gather the windows in a surface into heat loss elements.
            Dim numWindows As Integer = mj_Surf.NumWindows()
            ' Each window also gets its own heat-loss element, keyed by heat-loss type and
            ' element name. An existing element only grows in GrossArea. New window elements
            ' get no U-value here; CalculateAllWindowUValues sets it later for window and door
            ' types.
            Dim wj As Integer = 0
            While (wj < numWindows)
                Dim myWin As clsSGWindow = mj_Surf.Windows(wj)
                ' Find the building element via the guid.
                myEK = Nothing
                For Each ek As clsElementKey In myElementKeyRing
                    If ek.GUID = myWin.BEGUID Then
                        myEK = ek
                        Exit For
                    End If
                Next
                If myEK Is Nothing Then ErrorAndExit("Data handling error: Didn't find building element.") : Exit Sub
                '
                Dim HL As sapHeatLossType = IdentifyHLType(myEK.SAPType, mj_Surf.SurfType)
                '
                myHLEl = myDwel.FindHLElement(HL, myEK.Name)
                ' The window's heat-loss type comes from the window's own element type
                ' combined with the host surface's SurfType.
                If myHLEl IsNot Nothing Then
                    myHLEl.GrossArea += myWin.TotalArea()
                Else
                    ' Create a new heat loss element
                    myHLEl = New clsSGHeatLossElement()
                    myHLEl.GrossArea = myWin.TotalArea()
                    myHLEl.Name = myEK.Name
                    myHLEl.HLType = HL
                    myDwel.AddHLElementLast(myHLEl)
                End If
                wj += 1
            End While

            mj += 1
        End While
    End Sub

    Public Sub DetermineAllBridgeTypes()
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            DetermineDwellingBridges(mySGData.Dwelling(Me1))
        Next
    End Sub

    Public Sub DetermineDwellingBridges(myDwelling As clsSGDwelling)
        ' Determine the bridge type for each of the bridges
        Dim B As Integer = 0
        ' NumBridges is re-read on every pass, so duplicates appended below are visited as
        ' well.
        While B < myDwelling.NumBridges()
            ' Cache a copy of the bridge in an easy to read variable name.
            Dim myBridge As clsSGBridge = myDwelling.Bridges(B)
            ' In this context (post-clean) then we no longer need to examine any uncertain bridge cases as assessment is complete.
            If myBridge.BridgeType = sapBridgeType.UncertainBridge Then B += 1 : Continue While
            '
            ' Skip computation if the bridge type is already calculated or cannot be calculated.
            If Not myBridge.IsMulti() AndAlso myBridge.BridgeType <> sapBridgeType.Unspecified Then B += 1 : Continue While
            Dim surf1 = myBridge.GetSurface(0)
            Dim surf2 = myBridge.GetSurface(1)
            '
            If Not myBridge.IsMulti() Then

                ' Only single-surface-pair bridges with an Unspecified type reach this point.
                ' Bridges that already have a type keep it.
                myBridge.BridgeType = DetermineBridgeType(surf1.DetailedType, surf2.DetailedType, myBridge.IsHorizontal, myBridge.IsConcave)
                If ErrorState Then Exit Sub

                ' The Description puts the lower-valued detailed type first, so the same
                ' junction yields the same text whichever surface is first.
                ' MergeDwellingBridges relies on Description matching exactly.
                Dim S1 As String = EnumToStringDetailedType(myBridge.GetSurface(0).DetailedType)
                Dim S2 As String = EnumToStringDetailedType(myBridge.GetSurface(1).DetailedType)
                If myBridge.BridgeType = sapBridgeType.Impossible OrElse myBridge.BridgeType = sapBridgeType.Unrecognised Then
                    Dim Str1, Str2 As String
                    If myBridge.IsHorizontal Then
                        Str1 = ", Horizontal, "
                    Else
                        Str1 = ", Non-Horizontal, "
                    End If
                    If myBridge.IsConcave Then
                        Str2 = "Concave, "
                    Else
                        Str2 = "Convex, "
                    End If
                    If myBridge.BridgeType = sapBridgeType.Unrecognised Then
                        DBGMSG("Unrecognised thermal bridge: " & S1 & " and " & S2 & Str1 & Str2 & "in dwelling " & myDwelling.Name & ".")
                        If myDwelling.ColdArea Then
                            AddDebugCommentToLogFile("WARNING: Unrecognised thermal bridge: " & S1 & " and " & S2 & Str1 & Str2 & "in dwelling " & myDwelling.Name & ".")
                        Else
                            AddCommentToLogFile("Unrecognised thermal bridge: " & S1 & " and " & S2 & Str1 & Str2 & "in dwelling " & myDwelling.Name & ".")
                        End If
                    Else
                        If Not myDwelling.ColdArea Then
                            ' Impossible in a cold-area dwelling is neither logged nor raised.
                            ' The bridge simply keeps that type.
                            ErrorAndExit("Impossible thermal bridge: " & S1 & " and " & S2 & Str1 & Str2 & "in dwelling " & myDwelling.Name & ".")
                        End If
                    End If
                End If
                ' Tidy up the name
                If myBridge.GetSurface(0).DetailedType < myBridge.GetSurface(1).DetailedType Then
                    myBridge.Description = S1 & " and " & S2
                Else
                    myBridge.Description = S2 & " and " & S1
                End If
                myBridge.RefreshExtraDetails()
            End If
            ' De-homogenise the bridge into two bridges of join multiples.
            If myBridge.BridgeType = sapBridgeType.MultiE4E4 Then
                ' The second E4 gets a temporary type so that it isn't merged with the first.
                Dim dupeBridge As New clsSGBridge()
                dupeBridge.DuplicateBridge(myBridge)
                myBridge.BridgeType = sapBridgeType.E4
                ' CleanupDwellingBridges turns RBDTVR back into E4 after its overwrite and
                ' aggregation steps.
                dupeBridge.BridgeType = sapBridgeType.RBDTVR
                myDwelling.AddBridgeLast(dupeBridge)

            ElseIf myBridge.BridgeType = sapBridgeType.MultiE1R3 Then
                Dim dupeBridge As New clsSGBridge()
                dupeBridge.DuplicateBridge(myBridge)
                myBridge.BridgeType = sapBridgeType.E1
                dupeBridge.BridgeType = sapBridgeType.R3
                myDwelling.AddBridgeLast(dupeBridge)

            ElseIf myBridge.BridgeType = sapBridgeType.MultiE1E3 Then
                Dim Dupe2Bridge As New clsSGBridge()
                Dupe2Bridge.DuplicateBridge(myBridge)
                myBridge.BridgeType = sapBridgeType.E1
                Dupe2Bridge.BridgeType = sapBridgeType.E3
                myDwelling.AddBridgeLast(Dupe2Bridge)

            ElseIf myBridge.BridgeType = sapBridgeType.MultiR3R3 Then
                Dim dupeBridge As New clsSGBridge()
                dupeBridge.DuplicateBridge(myBridge)
                myBridge.BridgeType = sapBridgeType.R3
                dupeBridge.BridgeType = sapBridgeType.R3
                myDwelling.AddBridgeLast(dupeBridge)
            ElseIf myBridge.BridgeType = sapBridgeType.MultiR1R2 Then
                Dim dupeBridge As New clsSGBridge()
                dupeBridge.DuplicateBridge(myBridge)
                myBridge.BridgeType = sapBridgeType.R1
                dupeBridge.BridgeType = sapBridgeType.R2
                myDwelling.AddBridgeLast(dupeBridge)
            End If

            B += 1
        End While
    End Sub

    ''' <summary>
    ''' The lookup uses the lower enum value as AA and the higher as BB, so swapping the two
    ''' arguments gives the same array. A pair must therefore be entered under the case for its
    ''' lower-valued type. An entry placed under the higher-valued type is never reached.
    ''' </summary>
    Public Function BridgeTypeArray(surftype1 As sapDetailedType, surftype2 As sapDetailedType) As sapBridgeType()
        ' The table is symmetric, so look it up with the lower surface type first.
        Dim AA As sapDetailedType = CType(Math.Min(surftype1, surftype2), sapDetailedType)
        Dim BB As sapDetailedType = CType(Math.Max(surftype1, surftype2), sapDetailedType)
        ' The tables have been transcribed from 
        ' SAP10Manual4_Early_Version_June_2018.docx
        ' That is - the A with the B and the B with A should be the same one; that is, that one can read 1,2 and 2,1 and get the same answer.
        '
        ' Having disovered a data inconsistency where an E14 and E15 appear in different places then the answers were compared with the 2018 version and
        ' everything is identical except where E14 and E15 have been transposed. These represent what would have been errors in the original table (pre June 2018).
        ' The four entries are: convex non-horizontal, convex horizontal, concave non-horizontal, concave horizontal.
        Dim ba(3) As sapBridgeType
        '
        ' The default is "impossible".
        ' + If you encounter this, then the bridge type concerned should have been NOTTOCOUNT.
        ' + If you are working this table from the professional standard then suspect you are at fault in your deciphering the spec.
        Select Case AA
            Case sapDetailedType.AirExposedWall
                Select Case BB
                    Case sapDetailedType.GroundFloor : ba = {sapBridgeType.E5, sapBridgeType.E5, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.AirExposedWall : ba = {sapBridgeType.E16, sapBridgeType.Unrecognised, sapBridgeType.E17, sapBridgeType.Unrecognised}
                    Case sapDetailedType.AirExposedFlatRoof : ba = {sapBridgeType.Impossible, sapBridgeType.E14, sapBridgeType.Impossible, sapBridgeType.E24}
                    Case sapDetailedType.AirExposedSlopingRoof : ba = {sapBridgeType.E13, sapBridgeType.E11, sapBridgeType.R8, sapBridgeType.R8}
                    Case sapDetailedType.PartyWall : ba = {sapBridgeType.E18, sapBridgeType.Unrecognised, sapBridgeType.E18, sapBridgeType.Unrecognised}
                    Case sapDetailedType.InternalCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.E6, sapBridgeType.Impossible, sapBridgeType.E6}
                    Case sapDetailedType.PartyFloor : ba = {sapBridgeType.Impossible, sapBridgeType.E7, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.PartyCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.E7, sapBridgeType.Impossible, sapBridgeType.Unrecognised}
                    Case sapDetailedType.AirExposedFloor : ba = {sapBridgeType.Impossible, sapBridgeType.E20, sapBridgeType.Impossible, sapBridgeType.E21}
                    Case sapDetailedType.BasementWall : ba = {sapBridgeType.E16, sapBridgeType.Impossible, sapBridgeType.Unrecognised, sapBridgeType.Impossible}
                    Case sapDetailedType.ColdLinkCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.E12, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.ColdLinkWall : ba = {sapBridgeType.E18, sapBridgeType.Unrecognised, sapBridgeType.Unrecognised, sapBridgeType.Unrecognised}
                    Case sapDetailedType.ColdLinkFloor : ba = {sapBridgeType.Impossible, sapBridgeType.E7, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.GlazedWall : ba = {sapBridgeType.E4, sapBridgeType.Impossible, sapBridgeType.E4, sapBridgeType.Impossible}
                    Case sapDetailedType.GlazedRoof : ba = {sapBridgeType.R3, sapBridgeType.R3, sapBridgeType.R3, sapBridgeType.R3}
                    Case sapDetailedType.RoofWallColdLink : ba = {sapBridgeType.E18, sapBridgeType.Unrecognised, sapBridgeType.Unrecognised, sapBridgeType.Unrecognised}
                    Case sapDetailedType.RoofCeilingColdLink : ba = {sapBridgeType.Impossible, sapBridgeType.E12, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.PartyWallRoof : ba = {sapBridgeType.E18, sapBridgeType.Unrecognised, sapBridgeType.E18, sapBridgeType.Unrecognised}
                    Case sapDetailedType.PartyCeilingRoof : ba = {sapBridgeType.Impossible, sapBridgeType.E12, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.AirExposedRoofWall : ba = {sapBridgeType.E16, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.AirExposedSlopingRoofRoomCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.E11, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case Else : ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End Select

            Case sapDetailedType.AirExposedFlatRoof
                Select Case BB
                    Case sapDetailedType.PartyWall : ba = {sapBridgeType.Impossible, sapBridgeType.P4, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.AirExposedSlopingRoof : ba = {sapBridgeType.Impossible, sapBridgeType.R4, sapBridgeType.Impossible, sapBridgeType.R5}
                    Case sapDetailedType.PartyCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.E24, sapBridgeType.Impossible, sapBridgeType.Unrecognised}
                    Case sapDetailedType.ColdLinkWall : ba = {sapBridgeType.Impossible, sapBridgeType.P4, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.GlazedWall : ba = {sapBridgeType.Impossible, sapBridgeType.E1, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.BasementWall : ba = {sapBridgeType.Impossible, sapBridgeType.Unrecognised, sapBridgeType.Impossible, sapBridgeType.Unrecognised}
                    Case sapDetailedType.AirExposedRoofWall : ba = {sapBridgeType.Impossible, sapBridgeType.R9, sapBridgeType.Impossible, sapBridgeType.E24}
                    Case Else : ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End Select

            Case sapDetailedType.AirExposedSlopingRoof
                Select Case BB
                    Case sapDetailedType.PartyWall : ba = {sapBridgeType.P5, sapBridgeType.P5, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.AirExposedSlopingRoof : ba = {sapBridgeType.R4, sapBridgeType.R4, sapBridgeType.R5, sapBridgeType.R5}
                    Case sapDetailedType.PartyFloor : ba = {sapBridgeType.Impossible, sapBridgeType.E11, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.AirExposedFloor : ba = {sapBridgeType.Impossible, sapBridgeType.E20, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.ColdLinkWall : ba = {sapBridgeType.P5, sapBridgeType.P5, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.GlazedWall : ba = {sapBridgeType.E1, sapBridgeType.E1, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.PartyCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.Unrecognised, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.ColdLinkCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.Unrecognised, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.RoofWallColdLink : ba = {sapBridgeType.Impossible, sapBridgeType.R8, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.RoofCeilingColdLink : ba = {sapBridgeType.Impossible, sapBridgeType.R6, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.PartyWallRoof : ba = {sapBridgeType.Impossible, sapBridgeType.R8, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.PartyCeilingRoof : ba = {sapBridgeType.Impossible, sapBridgeType.R6, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.AirExposedRoofWall : ba = {sapBridgeType.R9, sapBridgeType.R9, sapBridgeType.R7, sapBridgeType.R7}
                    Case sapDetailedType.AirExposedSlopingRoofRoomCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.R7, sapBridgeType.Impossible}
                    Case Else : ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End Select

            Case sapDetailedType.AirExposedRoofWall
                Select Case BB
                    Case sapDetailedType.AirExposedRoofWall : ba = {sapBridgeType.E16, sapBridgeType.Impossible, sapBridgeType.E17, sapBridgeType.Impossible}
                    Case sapDetailedType.AirExposedSlopingRoofRoomCeiling : ba = {sapBridgeType.R9, sapBridgeType.R9, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.PartyWall : ba = {sapBridgeType.E18, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case Else : ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End Select

            Case sapDetailedType.GroundFloor
                Select Case BB
                    Case sapDetailedType.PartyWall : ba = {sapBridgeType.Impossible, sapBridgeType.P1, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.BasementWall : ba = {sapBridgeType.Impossible, sapBridgeType.E22, sapBridgeType.Impossible, sapBridgeType.E19}
                    Case sapDetailedType.ColdLinkWall : ba = {sapBridgeType.Impossible, sapBridgeType.P1, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.GlazedWall : ba = {sapBridgeType.Impossible, sapBridgeType.E3, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case Else : ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End Select

            Case sapDetailedType.PartyWall
                Select Case BB
                    ' NotABridge marks junctions that are looked up but produce no bridge
                    ' type.
                    Case sapDetailedType.PartyWall : ba = {sapBridgeType.NotABridge, sapBridgeType.Unrecognised, sapBridgeType.NotABridge, sapBridgeType.Unrecognised}
                    Case sapDetailedType.PartyCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.P3, sapBridgeType.Impossible, sapBridgeType.P3}
                    Case sapDetailedType.PartyFloor : ba = {sapBridgeType.Impossible, sapBridgeType.P3, sapBridgeType.Impossible, sapBridgeType.P3}
                    Case sapDetailedType.InternalCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.P2, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.InternalFloor : ba = {sapBridgeType.Impossible, sapBridgeType.P2, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.ColdLinkCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.P4, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.ColdLinkWall : ba = {sapBridgeType.NotABridge, sapBridgeType.Unrecognised, sapBridgeType.NotABridge, sapBridgeType.Unrecognised}
                    Case sapDetailedType.ColdLinkFloor : ba = {sapBridgeType.Impossible, sapBridgeType.P3, sapBridgeType.Impossible, sapBridgeType.P3}
                    Case sapDetailedType.RoofWallColdLink : ba = {sapBridgeType.NotABridge, sapBridgeType.Unrecognised, sapBridgeType.NotABridge, sapBridgeType.Unrecognised}
                    Case sapDetailedType.RoofCeilingColdLink : ba = {sapBridgeType.Impossible, sapBridgeType.P4, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case Else : ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End Select
            Case sapDetailedType.BasementWall
                Select Case BB
                    Case sapDetailedType.BasementWall : ba = {sapBridgeType.E16, sapBridgeType.Unrecognised, sapBridgeType.E17, sapBridgeType.Unrecognised}
                    Case sapDetailedType.PartyCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.E7, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.PartyWall : ba = {sapBridgeType.E18, sapBridgeType.Unrecognised, sapBridgeType.Unrecognised, sapBridgeType.Unrecognised}
                    Case sapDetailedType.PartyFloor : ba = {sapBridgeType.Impossible, sapBridgeType.Unrecognised, sapBridgeType.Impossible, sapBridgeType.Unrecognised}
                    Case sapDetailedType.InternalCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.E6, sapBridgeType.Impossible, sapBridgeType.E6}
                    Case Else : ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End Select
                '
            Case sapDetailedType.ColdLinkWall
                Select Case BB
                    Case sapDetailedType.ColdLinkWall : ba = {sapBridgeType.NotABridge, sapBridgeType.Unrecognised, sapBridgeType.NotABridge, sapBridgeType.Unrecognised}
                    Case sapDetailedType.ColdLinkFloor : ba = {sapBridgeType.Impossible, sapBridgeType.P3, sapBridgeType.Impossible, sapBridgeType.P3}
                    Case sapDetailedType.ColdLinkCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.Unrecognised, sapBridgeType.Impossible, sapBridgeType.E24}
                    Case Else : ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End Select

            Case sapDetailedType.PartyCeiling
                If BB = sapDetailedType.ColdLinkWall Then
                    ba = {sapBridgeType.Impossible, sapBridgeType.P3, sapBridgeType.Impossible, sapBridgeType.P3}
                Else
                    ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End If

            Case sapDetailedType.PartyFloor
                If BB = sapDetailedType.PartyWallRoof OrElse BB = sapDetailedType.ColdLinkWall Then
                    ba = {sapBridgeType.Impossible, sapBridgeType.P3, sapBridgeType.Impossible, sapBridgeType.P3}
                Else
                    ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End If
            Case sapDetailedType.InternalCeiling
                If BB = sapDetailedType.ColdLinkWall Then
                    ba = {sapBridgeType.Impossible, sapBridgeType.P2, sapBridgeType.Impossible, sapBridgeType.Impossible}
                Else
                    ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End If

            Case sapDetailedType.AirExposedFloor
                Select Case BB
                    Case sapDetailedType.PartyWall : ba = {sapBridgeType.Impossible, sapBridgeType.P7, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.GlazedWall : ba = {sapBridgeType.Impossible, sapBridgeType.E3, sapBridgeType.Impossible, sapBridgeType.E1}
                    Case sapDetailedType.GroundFloor : ba = {sapBridgeType.Impossible, sapBridgeType.NotABridge, sapBridgeType.Impossible, sapBridgeType.NotABridge}
                    Case sapDetailedType.ColdLinkWall : ba = {sapBridgeType.Impossible, sapBridgeType.Unrecognised, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.BasementWall : ba = {sapBridgeType.Impossible, sapBridgeType.Unrecognised, sapBridgeType.Impossible, sapBridgeType.Unrecognised}
                    Case Else : ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End Select
                '
            Case sapDetailedType.GlazedWall
                Select Case BB
                    ' Multi* results are placeholders. DetermineDwellingBridges splits each
                    ' one into two bridges of concrete types.
                    Case sapDetailedType.GlazedWall : ba = {sapBridgeType.MultiE4E4, sapBridgeType.Impossible, sapBridgeType.MultiE4E4, sapBridgeType.Impossible}
                    Case sapDetailedType.GlazedRoof : ba = {sapBridgeType.Impossible, sapBridgeType.MultiE1R3, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.InternalCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.MultiE1E3, sapBridgeType.Impossible, sapBridgeType.E6}
                    Case sapDetailedType.ColdLinkFloor : ba = {sapBridgeType.Impossible, sapBridgeType.E3, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.ColdLinkWall : ba = {sapBridgeType.E4, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.PartyWall : ba = {sapBridgeType.E4, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.PartyFloor : ba = {sapBridgeType.Impossible, sapBridgeType.E3, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case sapDetailedType.PartyCeiling : ba = {sapBridgeType.Impossible, sapBridgeType.E1, sapBridgeType.Impossible, sapBridgeType.Impossible}
                    Case Else : ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End Select

            Case sapDetailedType.GlazedRoof
                If BB = sapDetailedType.GlazedRoof Then
                    ba = {sapBridgeType.MultiR3R3, sapBridgeType.MultiR1R2, sapBridgeType.MultiR3R3, sapBridgeType.MultiR1R2}
                Else
                    ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End If
            Case sapDetailedType.ColdLinkCeiling
                If BB = sapDetailedType.RoofWallColdLink Then
                    ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.E24}
                Else
                    ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End If
            Case sapDetailedType.RoofWallColdLink
                If BB = sapDetailedType.RoofCeilingColdLink Then
                    ba = {sapBridgeType.Impossible, sapBridgeType.R9, sapBridgeType.Impossible, sapBridgeType.Impossible}
                Else
                    ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End If
            Case sapDetailedType.AirExposedSlopingRoofRoomCeiling
                If BB = sapDetailedType.AirExposedSlopingRoofRoomCeiling Then
                    ba = {sapBridgeType.Impossible, sapBridgeType.R4, sapBridgeType.Impossible, sapBridgeType.R5}
                Else
                    ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
                End If

            Case Else
                ba = {sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible, sapBridgeType.Impossible}
        End Select
        '
        Return ba
    End Function

    Public Function DetermineBridgeType(surftype1 As sapDetailedType, surftype2 As sapDetailedType, Horiz As Boolean, Concave As Boolean) As sapBridgeType
        Dim ba(3) As sapBridgeType
        ba = BridgeTypeArray(surftype1, surftype2)
        '   Pick the entry for the convex/concave and horizontal/non-horizontal case.
        Dim BType As sapBridgeType = sapBridgeType.Unspecified

        ' The array index follows the order noted in BridgeTypeArray. Concave selects entries
        ' 2 and 3, and Horiz selects the second of each pair. For example, concave and
        ' horizontal gives ba(3).
        If Concave Then
            If Horiz Then
                BType = ba(3)
            Else
                BType = ba(2)
            End If
        Else
            If Horiz Then
                BType = ba(1)
            Else
                BType = ba(0)
            End If
        End If
        '
        Return BType
    End Function

    Public Sub FindAllBridges()
        For Me1 = 0 To mySGData.NumDwellings - 1
            If ErrorState Then Exit For
            FindDwellingBridges(mySGData.Dwelling(Me1))
        Next
    End Sub

    Public Sub CompileSurveyData()
        '+++    Scan surfaces stored by zone and place them by dwelling and reset the index to ensure these indices run 1...NS.
        Dim mdwIndex As Integer = 0
        For Each myZone As clsSurveyDwelling In mySurveyData

            Dim mySGDwelling As New clsSGDwelling()
            ' MasterID counts from 0 in survey order. Each surface's ParentDwellingIndex
            ' refers to it.
            mySGDwelling.MasterID = mdwIndex : mdwIndex += 1
            mySGDwelling.Name = myZone.Name
            mySGDwelling.Description = myZone.Description
            mySGDwelling.ColdArea = myZone.ColdArea
            For Each myZoneSurvey As clsSurveyZone In myZone.Zones()

                ' This sums the floor area of living zones. CheckLivingAreas skips dwellings
                ' where the total is 0.
                If myZoneSurvey.LivingArea Then mySGDwelling.LivingAreaArea += myZoneSurvey.FloorArea

                ' Add the zone guid to the dwelling zone guid
                mySGDwelling.AddZoneGUIDLast(myZoneSurvey.GUID)

                ' Create or link a storey to assign surfaces to.
                Dim mySurveyStorey As clsSurveyStorey = Nothing
                ' Exit For leaves only the inner loop. If a zone GUID is listed under more
                ' than one storey, the last such storey is used.
                For Each sto In myStoreyData
                    For Each ge As String In sto.GUIDs
                        If ge = myZoneSurvey.GUID Then
                            mySurveyStorey = sto
                            Exit For
                        End If
                    Next
                Next
                If mySurveyStorey Is Nothing Then ErrorAndExit("Data handling error: Didn't find storey.") : Exit Sub
                ' This is an inefficient linear search through all the stories comparing all their zone guids with the zone you are searching for
                ' Ideally zones would be referenced backwards to the storey they are contained in - a useful improvement to add.

                'Does the storey exist already in the dwelling?
                Dim SGStorey As clsSGStorey = Nothing
                ' Storeys are matched by name within the dwelling, so all zones on one storey
                ' share one clsSGStorey.
                For i As Integer = 0 To mySGDwelling.NumStoreys - 1
                    If mySGDwelling.Storeys(i).Name = mySurveyStorey.Name Then
                        SGStorey = mySGDwelling.Storeys(i)
                        Exit For
                    End If
                Next
                'If the storey doesn't exist in the dwelling then create it.
                If SGStorey Is Nothing Then
                    SGStorey = New clsSGStorey()
                    SGStorey.Name = mySurveyStorey.Name
                    SGStorey.VerticalIndex = mySurveyStorey.VerticalIndex
                    mySGDwelling.AddStoreyLast(SGStorey)
                End If
                ' Add volume and floor area of this zone to the corresponding storeys in the sg dwelling.
                ' NOTE: We actually add the SUM OF VOLUME and we sum AREA too so that we can make an average ceilng height at the end, 
                ' not add the average for each surface. That could present us with problems later - so bear that in mind.
                SGStorey.Volume += myZoneSurvey.Volume : SGStorey.FloorArea += myZoneSurvey.FloorArea

                ' Find the zone surfaces that contribute to the zone and copy them into SG surfaces 
                ' (with survey data, room assignment yet to be done)
                For Each mySurf As clsSurveySurface In myZoneSurvey.Surfaces

                    ' Ignore nulls - they show up when exporting and they aren't needed in this context.
                    If mySurf.BEName = "TBD_Null" OrElse mySurf.VH.NumVerts < 3 Then Continue For

                    ' Surfaces named "TBD_Null" and surfaces with fewer than 3 vertices have
                    ' already been dropped above and never reach the dwelling.
                    Dim myNewSGSurface As New clsSGSurface()
                    myNewSGSurface.ParentZoneLiving = myZoneSurvey.LivingArea

                    myNewSGSurface.ParentDwellingIndex = mySGDwelling.MasterID

                    myNewSGSurface.VH.CopyVH(mySurf.VH)
                    myNewSGSurface.CreateUnitVector(mySurf.Orientation, mySurf.Inclination)
                    myNewSGSurface.Orientation = mySurf.Orientation
                    myNewSGSurface.Inclination = mySurf.Inclination
                    myNewSGSurface.BEGuid = mySurf.BEGuid
                    myNewSGSurface.ZoneSurfaceGUID1 = mySurf.ZoneSurfaceGUID1
                    myNewSGSurface.ZoneSurfaceGUID2 = mySurf.ZoneSurfaceGUID2
                    myNewSGSurface.LinkZoneGUID = mySurf.LinkZoneGUID
                    myNewSGSurface.TBDCode = mySurf.Name

                    myNewSGSurface.SecondaryBEFraction = mySurf.SecondaryBEFraction
                    myNewSGSurface.SecondaryConsName = mySurf.SecondaryConsName

                    myNewSGSurface.StoreyName = mySurveyStorey.Name
                    myNewSGSurface.StoreyIndex = mySurveyStorey.VerticalIndex

                    ' Find the BE corresponding to this surface and assign SurfType and DetailedType
                    Dim myBE As clsElementKey = Nothing
                    For Each mySAPBE As clsElementKey In myElementKeyRing
                        If mySAPBE.GUID = myNewSGSurface.BEGuid Then
                            myBE = mySAPBE
                            Exit For
                        End If
                    Next
                    If myBE Is Nothing Then ErrorAndExit("Data handling error: Didn't find building element.") : Exit Sub

                    'Assign the type of this BE to the sg surface so this surface has its type (according to the BE). The fields of the sgsurface are
                    ' filled with the surface type that might be adjusted below.
                    Dim myOriginalType As sapBEType = myBE.SAPType
                    ' Surfaces whose element is typed Ignore are not added to the dwelling at
                    ' all.
                    If myOriginalType <> sapBEType.Ignore Then

                        Dim myZoneSurveyIdent = ""
                        myZoneSurveyIdent &= vbCrLf & "Zone: " & myZoneSurvey.Name & vbCrLf & "Dwelling: " & myZoneSurvey.ParentDwellingName

                        Select Case mySurf.OBoundaryCondition
                            Case "Ground" 'This indicates that this is a ground-supported surface
                                myNewSGSurface.SurfType = sapSurfType.GroundLinked

                                Select Case myOriginalType
                                    Case sapBEType.Floor
                                        ' A floor counts as a floor only at an inclination of
                                        ' 170 or more. Walls must lie between 45 and 135.
                                        If mySurf.Inclination >= 170 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.GroundFloor
                                        Else
                                            ErrorAndExit("Unexpected ground floor inclination, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If

                                    Case sapBEType.Wall
                                        If mySurf.Inclination >= 45 AndAlso mySurf.Inclination <= 135 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.BasementWall
                                            'TW56 "11.4 Basement walls and floors in the case of non-habitable rooms such as cellars, 
                                            'heat loss should be accounted for in thermal bridges E19 and E22 only 
                                            '(so the the transmission heat loss coefficient for basement wall and floor should then be set to zero)."
                                        Else
                                            ErrorAndExit("Unexpected wall inclination, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If
                                    Case Else
                                        ErrorAndExit("Unexpected ground-linked surface, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                End Select

                            Case "Outdoors" 'This indicates that this surface is exposed to the sun and wind and the exterior condition property will be set.
                                myNewSGSurface.SurfType = sapSurfType.Exposed
                                Select Case myOriginalType
                                    Case sapBEType.Roof
                                        If mySurf.Inclination = 0 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.AirExposedFlatRoof
                                        Else
                                            myNewSGSurface.DetailedType = sapDetailedType.AirExposedSlopingRoof
                                            If mySurf.Inclination >= 90 Then ErrorAndExit("Unexpected roof inclination, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If
                                    Case sapBEType.CeilingRoofRoom
                                        If mySurf.Inclination = 0 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.AirExposedFlatRoof
                                        Else
                                            myNewSGSurface.DetailedType = sapDetailedType.AirExposedSlopingRoofRoomCeiling
                                            If mySurf.Inclination >= 90 Then ErrorAndExit("Unexpected roof inclination, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If

                                    Case sapBEType.Wall
                                        If mySurf.Inclination >= 45 AndAlso mySurf.Inclination <= 135 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.AirExposedWall
                                        Else
                                            ErrorAndExit("Unexpected inclination for exposed wall, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If

                                    Case sapBEType.WallRoofRoom
                                        If mySurf.Inclination >= 45 AndAlso mySurf.Inclination <= 135 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.AirExposedRoofWall
                                        Else
                                            ErrorAndExit("Unexpected inclination for exposed wall, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If
                                    Case sapBEType.Floor
                                        If mySurf.Inclination >= 170 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.AirExposedFloor
                                        Else
                                            ErrorAndExit("Unexpected inclination for exposed floor, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If

                                    Case sapBEType.Window
                                        ' A window element used as a surface counts as a
                                        ' glazed roof below 80 degrees and as a glazed wall
                                        ' from 80 to 135. Anything steeper than 135 is an
                                        ' error.
                                        If mySurf.Inclination < 80 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.GlazedRoof
                                        ElseIf mySurf.Inclination <= 135 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.GlazedWall
                                        Else
                                            ErrorAndExit("Unexpected glazed wall inclination, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If
                                    Case sapBEType.RoofWindow
                                        If mySurf.Inclination < 90 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.GlazedRoof
                                        Else
                                            ErrorAndExit("Unexpected roof window inclination, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If
                                    Case Else
                                        ErrorAndExit("Unexpected surface type, building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                End Select


                            Case "Adiabatic" ' A link to an adjacent area set up with a corresponding surface in the target zone
                                myNewSGSurface.SurfType = sapSurfType.ColdLink
                                '
                                Select Case myOriginalType
                                    Case sapBEType.Floor
                                        myNewSGSurface.DetailedType = sapDetailedType.PartyFloor
                                    Case sapBEType.Wall
                                        If mySurf.Inclination >= 45 AndAlso mySurf.Inclination <= 135 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.PartyWall
                                        Else
                                            ErrorAndExit("Unexpected wall inclination, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If
                                    Case Else
                                        ErrorAndExit("Unexpected adiabatic surface type, building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                End Select
                            Case "Internal" 'This indicates that the surface is either an interior partition or part of a thick wall that is not exposed to the outdoors
                                myNewSGSurface.SurfType = sapSurfType.Interior 'Created here but it will not survive
                                Select Case myOriginalType
                                    Case sapBEType.Floor
                                        ' Zone-internal floors are dropped here. From
                                        ' "Internal" only walls at exactly 90 degrees are
                                        ' kept.
                                        Continue For
                                    Case sapBEType.Wall, sapBEType.WallRoofRoom
                                        If mySurf.Inclination = 90 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.InternalWall
                                        Else
                                            ErrorAndExit("Unexpected internal wall inclination, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If
                                    Case Else
                                        ErrorAndExit("Unexpected surface internal to a zone, building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                End Select
                            ' "Surface" links start as ColdLink. CheckDwellingPartyWalls later
                            ' makes a pair internal when both faces are in the same dwelling.
                            Case "Surface" 'Partitions linked to a surface in another zone
                                myNewSGSurface.SurfType = sapSurfType.ColdLink
                                Select Case myOriginalType
                                    Case sapBEType.Wall
                                        If mySurf.Inclination = 90 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.PartyWall
                                        Else
                                            ErrorAndExit("Unexpected wall inclination, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If

                                    Case sapBEType.WallRoofRoom
                                        If mySurf.Inclination = 90 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.PartyWallRoof
                                        Else
                                            ErrorAndExit("Unexpected wall inclination, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If
                                    Case sapBEType.Floor
                                        myNewSGSurface.DetailedType = sapDetailedType.PartyFloor
                                    Case sapBEType.CeilingRoofRoom
                                        myNewSGSurface.DetailedType = sapDetailedType.PartyCeilingRoof
                                    ' A window element at a link position is typed as a
                                    ' PartyWall.
                                    Case sapBEType.Window ' This is the only window type allowed here.
                                        If mySurf.Inclination = 90 Then
                                            myNewSGSurface.DetailedType = sapDetailedType.PartyWall
                                        Else
                                            ErrorAndExit("Unexpected wall inclination, " & mySurf.Inclination & ", building element " & mySurf.BEName & "." & myZoneSurveyIdent) : Exit Sub
                                        End If
                                    Case Else
                                        Dim Str As String = "Unexpected link surface, building element " & mySurf.BEName & "."
                                        Str &= vbCrLf & "This building element was assigned type """ & EnumToStringBEType(myOriginalType) & """ but appears as a link surface in zone """ & myZoneSurvey.Name & """."
                                        Str &= myZoneSurveyIdent
                                        ErrorAndExit(Str) : Exit Sub
                                End Select

                            Case Else
                                DBGVITAL("WHAT?!")
                        End Select

                        ' Add the surface to the dwelling
                        mySGDwelling.AddSurfaceLast(myNewSGSurface)

                    End If

                Next

                For Each mySurf As clsSurveyWindow In myZoneSurvey.Windows
                    ' Create the new SG Window
                    Dim myWin As New clsSGWindow()
                    myWin.BEName = mySurf.BEName
                    myWin.BEGUID = mySurf.BEGUID

                    ' Identify the building element of this window
                    Dim myEK As clsElementKey = Nothing
                    For Each mySAPBE As clsElementKey In myElementKeyRing
                        If mySAPBE.GUID = myWin.BEGUID Then
                            myEK = mySAPBE
                            Exit For
                        End If
                    Next
                    If myEK Is Nothing Then ErrorAndExit("Data handling error: Failed to find building element.") : Exit Sub

                    ' Don't compile window data for ignored surfaces - such ignored surfaces can be suppressed for swimming pools, voids, etc. - not influencing
                    ' basic geometry.
                    If myEK.SAPType = sapBEType.Ignore Then Continue For

                    Dim myBEnum As sapBEType = CType(myEK.SAPType, sapBEType)

                    ' Validate the window - it cannot be anything except a door or window
                    Select Case myBEnum
                        Case sapBEType.Door, sapBEType.Window, sapBEType.DoorInConservatory, sapBEType.WindowInConservatory, sapBEType.WindowInRoofRoom
                            myWin.BEType = myBEnum
                        Case Else
                            ErrorAndExit("Expected building element """ & myEK.Name & """ to be a window or door, but it has been marked as " & EnumToStringBEType(myBEnum) & ".") : Exit Sub
                    End Select

                    ' Add the data to the window
                    myWin.TotalArea = mySurf.FrameArea() + mySurf.PaneArea()
                    ' The host surface for the window is found by TBDCode, which holds the
                    ' survey surface's Name.
                    myWin.PaneArea = mySurf.PaneArea()
                    myWin.VH = mySurf.FrameVH
                    myWin.PaneConstructionName = mySurf.PaneConstructionName
                    myWin.FrameConstructionName = mySurf.FrameConstructionName

                    ' Find the surface that this window belongs to
                    Dim mySGSurf As clsSGSurface = mySGDwelling.FindSGSurfByCode(mySurf.HostSurfaceName)
                    ' A host surface that is not an exposed wall or roof is only logged. The
                    ' window is still attached to it.
                    If mySGSurf.DetailedType <> sapDetailedType.AirExposedWall AndAlso mySGSurf.DetailedType <> sapDetailedType.AirExposedSlopingRoof AndAlso mySGSurf.DetailedType <> sapDetailedType.AirExposedFlatRoof Then
                        DBGMSG("Host surface for window is not an exposed wall or roof.")
                    End If

                    ' Add the window to the surface
                    mySGSurf.AddWindowLast(myWin)

                Next

            Next

            ' Convert the SG Dwelling's storeys to a mean height type variable by computing average height.
            ' (So although zones in the dwelling aren't all flat roofed, but assumed to be that way).
            ' Sloped roofs, etc., need to be averaged.
            For i = 0 To mySGDwelling.NumStoreys - 1
                ' This is the mean height from summed zone volume over summed zone floor area.
                ' Example: zones of 50 × 2.4 and 30 × 2.7 give 201 / 80 = 2.5125. A storey
                ' with zero floor area gets a non-finite height, because Single division does
                ' not raise.
                mySGDwelling.Storeys(i).MeanCeilHt = mySGDwelling.Storeys(i).Volume / mySGDwelling.Storeys(i).FloorArea
                ' Volume and FloorArea are zeroed so that CollectDwellingStoreyDimensions can
                ' rebuild them from floor surfaces after classification. Only MeanCeilHt
                ' carries over.
                mySGDwelling.Storeys(i).Volume = 0
                mySGDwelling.Storeys(i).FloorArea = 0
            Next
            ' Add the sg dwelling to the data
            mySGData.AddDwellingLast((mySGDwelling))

        Next
        '
    End Sub

    Public Function GetLineFromVH(myVH As clsSGVertexHolder, Index As Integer) As Single(,)
        ' Return the Indexth edge line from the vertex holder.
        Dim myLine(1, 2) As Single
        myLine(0, 0) = myVH(Index, 0)
        myLine(0, 1) = myVH(Index, 1)
        myLine(0, 2) = myVH(Index, 2)
        ' The last edge wraps back to vertex 0. With 4 vertices, Index 3 gives the edge from
        ' vertex 3 to vertex 0. Index must lie in 0..NumVerts-1.
        If Index = myVH.NumVerts - 1 Then
            myLine(1, 0) = myVH(0, 0)
            myLine(1, 1) = myVH(0, 1)
            myLine(1, 2) = myVH(0, 2)
        Else
            myLine(1, 0) = myVH(Index + 1, 0)
            myLine(1, 1) = myVH(Index + 1, 1)
            myLine(1, 2) = myVH(Index + 1, 2)
        End If
        Return myLine
    End Function


    Public Function LinesAreColinearWithOverlapAndOneMatch(Line1(,) As Single, Line2(,) As Single, tolerance As Single) As Boolean
        ' A reversed end match within tolerance is required before anything else. Without one,
        ' the lines are never merged, even if they overlap.
        If Not OneLineEndMatches(Line1, Line2, tolerance, False) Then Return False
        If LinesAreColinearWithOverlap(Line1, Line2) Then
            Return True
        ElseIf LinesAreParallel(Line1, Line2, True) Then
            ' Linear match but no overlap - check that the other ends don't match as well.
            If LineEndsAreWithin3D(tolerance, Line1, 0, Line2, 0) Then Return False
            If LineEndsAreWithin3D(tolerance, Line1, 1, Line2, 1) Then Return False
            Return True
        Else ' They aren't parallel and they don't overlap so don't merge them.
            Return False
        End If
    End Function

    ''' <summary>
    ''' The reversed pairings are always tested. Same-direction pairings are tested only when
    ''' checkboth is set.
    ''' </summary>
    Public Function OneLineEndMatches(Line1(,) As Single, Line2(,) As Single, tolerance As Single, checkboth As Boolean)
        'Tests if ends align (reversed).
        If LineEndsAreWithin3D(tolerance, Line1, 0, Line2, 1) Then Return True
        If LineEndsAreWithin3D(tolerance, Line1, 1, Line2, 0) Then Return True
        ' Test if one end is the same
        If checkboth Then
            If LineEndsAreWithin3D(tolerance, Line1, 0, Line2, 0) Then Return True
            If LineEndsAreWithin3D(tolerance, Line1, 1, Line2, 1) Then Return True
        End If
        Return False
    End Function

    Public Function LinesAreColinearWithOverlap(Line1(,) As Single, Line2(,) As Single) As Boolean
        Dim mergeVH As New clsSGVertexHolder()
        mergeVH.AddVertex(Line1(0, 0), Line1(0, 1), Line1(0, 2))
        mergeVH.AddVertex(Line1(1, 0), Line1(1, 1), Line1(1, 2))
        mergeVH.AddVertex(Line2(0, 0), Line2(0, 1), Line2(0, 2))
        mergeVH.AddVertex(Line2(1, 0), Line2(1, 1), Line2(1, 2))
        ' All four endpoints go into one holder, and PurgeRedundant(True) drops points on
        ' straight runs. Three or more survivors mean the lines are not colinear. With two
        ' survivors, their separation is taken as the combined extent.
        mergeVH.PurgeRedundant(True)
        ' If three or more vertices survive the purge then the lines are not colinear.
        If mergeVH.NumVerts >= 3 Then Return False
        Dim Line1length As Single = LineLength(Line1)
        Dim Line2length As Single = LineLength(Line2)
        Dim totalsep As Single = mergeVH.Separation(0, 1)
        ' Make the 5% inexact.
        If Line1length + Line2length > totalsep * 1.05 Then
            Return True
        Else ' No overlap.
            Return False
        End If
    End Function

    Public Function LinesAreParallel(Line1(,) As Single, Line2(,) As Single, ReverseOne As Boolean) As Boolean
        ' Unit directions are compared component by component, each within 0.1. Only direction
        ' is tested, so two parallel lines some distance apart also pass. ReverseOne flips
        ' Line2, so lines running in opposite directions count as parallel.
        Dim tolerance As Single = 0.1
        ' First line direction is from line start to end.
        Dim En1 As Single = Line1(1, 0) - Line1(0, 0), En2 As Single = Line1(1, 1) - Line1(0, 1), En3 As Single = Line1(1, 2) - Line1(0, 2)
        ' Normalise line unit vector
        Dim Hyp As Single = Hypot(En1, En2, En3)
        En1 /= Hyp : En2 /= Hyp : En3 /= Hyp
        ' Second line direction is from line start to end - unless we are checking parallel but opposite direction then we will reverse.
        Dim Em1 As Single, Em2 As Single, Em3 As Single
        If ReverseOne Then
            ' Reverse direction if we are checking to see if the lines match but in opposite directions.
            Em1 = Line2(0, 0) - Line2(1, 0) : Em2 = Line2(0, 1) - Line2(1, 1) : Em3 = Line2(0, 2) - Line2(1, 2)
        Else
            Em1 = Line2(1, 0) - Line2(0, 0) : Em2 = Line2(1, 1) - Line2(0, 1) : Em3 = Line2(1, 2) - Line2(0, 2)
        End If
        ' Normalise line unit vector
        Hyp = Hypot(Em1, Em2, Em3)
        Em1 /= Hyp : Em2 /= Hyp : Em3 /= Hyp
        ' Test for angular match
        If Not IsWithin(tolerance, En1, Em1) Then Return False
        If Not IsWithin(tolerance, En2, Em2) Then Return False
        If Not IsWithin(tolerance, En3, Em3) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' "Forward" here means Line1's start lies on Line2's end and Line1's end on Line2's start.
    ''' That is the same edge walked in opposite directions, which is how two neighbouring
    ''' polygons with the same winding share an edge.
    ''' </summary>
    Public Function LineEndsMatch(Line1(,) As Single, Line2(,) As Single, tolerance As Single)
        'Test if ends align (forward)
        If LineEndsAreWithin3D(tolerance, Line1, 0, Line2, 1) AndAlso LineEndsAreWithin3D(tolerance, Line1, 1, Line2, 0) Then
            Return True
        End If
        Return False
    End Function

    Public Function LineEndsMatchBackwards(Line1(,) As Single, Line2(,) As Single, tolerance As Single)
        'Test if ends align (backwards).
        If LineEndsAreWithin3D(tolerance, Line1, 0, Line2, 0) AndAlso LineEndsAreWithin3D(tolerance, Line1, 1, Line2, 1) Then
            Return True
        End If
        Return False
    End Function

    Public Function LineEndsAreWithin3D(tolerance As Single, Line1(,) As Single, end1 As Integer, Line2(,) As Single, end2 As Integer) As Boolean
        Dim C1(2) As Single
        ' end1 and end2 must each be 0 (start) or 1 (end).
        If end1 = 0 Then
            C1 = {Line1(0, 0), Line1(0, 1), Line1(0, 2)}
        ElseIf end1 = 1 Then
            C1 = {Line1(1, 0), Line1(1, 1), Line1(1, 2)}
        Else
            ErrorAndExit("Unexpected error. This should never occur!")
        End If
        Dim C2(2) As Single
        If end2 = 0 Then
            C2 = {Line2(0, 0), Line2(0, 1), Line2(0, 2)}
        ElseIf end2 = 1 Then
            C2 = {Line2(1, 0), Line2(1, 1), Line2(1, 2)}
        Else
            ErrorAndExit("Unexpected error. This should never occur!")
        End If
        If PointIsWithin3D(tolerance, C1, C2) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns False when no combination clears the crossing. The caller then tries the reverse
    ''' winding, and if that also fails it raises ErrorAndExit.
    ''' </summary>
    Public Function RetractHole(ByRef theVH As clsSGVertexHolder, MinIndexF As Long, HLimit As Long) As Boolean
        'PRECONDITION is that a hole is inserted in the perimeter and that the minimum index is stated for the insertion.
        '+++   Retract the four vertices at the ends of the bridge into the hole, trying each combination in turn
        '   until the bridge edge no longer crosses the polygon.
        '+++
        Dim ParentFrom1X, ParentFrom1Y, ParentFrom1Z As Single
        Dim ParentFrom2X, ParentFrom2Y, ParentFrom2Z As Single
        Dim ParentTo1X, ParentTo1Y, ParentTo1Z As Single
        Dim ParentTo2X, ParentTo2Y, ParentTo2Z As Single
        Dim ParentAnchor1(2) As Single
        Dim ParentAnchor2(2) As Single

        ' HLimit is the hole's highest vertex index, not its count. For a four-vertex hole
        ' (HLimit 3) the four positions are MinIndexF, MinIndexF + 1, MinIndexF + 5 and
        ' MinIndexF + 6. They must be the two copies of each end of the cut, as laid out by
        ' ExcavateSurfaceHoles. Any change to how many vertices that routine inserts moves
        ' these offsets.
        Dim ID2 As Long = MinIndexF + 1
        Dim ID3 As Long = MinIndexF + (HLimit) + 2
        Dim ID4 As Long = MinIndexF + (HLimit) + 3

        ' The coordinates captured here are what every failed combination is restored to. They
        ' are taken before any Retract call.
        theVH.PrintCoords(MinIndexF, ParentFrom1X, ParentFrom1Y, ParentFrom1Z)
        theVH.PrintCoords(ID2, ParentFrom2X, ParentFrom2Y, ParentFrom2Z)
        theVH.PrintCoords(ID3, ParentTo1X, ParentTo1Y, ParentTo1Z)
        theVH.PrintCoords(ID4, ParentTo2X, ParentTo2Y, ParentTo2Z)

        theVH.Retract(MinIndexF, False, 0.01)
        theVH.Retract(ID2, True, 0.01)
        theVH.Retract(ID3, False, 0.01)
        theVH.Retract(ID4, True, 0.01)

        Dim status As Boolean = False
        Dim GiveUp As Boolean = False
        ' combo is a bit mask of which cut-end vertices are retracted: 1 is MinIndexF, 2 is
        ' ID2, 4 is ID3 and 8 is ID4. The first test runs with all four already retracted.
        ' After each failure the four vertices are put back and the next mask is applied.
        ' Because of the skips below, the sequence of masks is 3, 5, 7, 10, 11, 12, 13, 14 and
        ' 15. Masks 4, 6, 8 and 9 are never tried. Reaching 16 applies no retraction and gives
        ' up, so on a False return all four vertices are back at their saved positions.
        Dim combo As Short = 2
        While status = False
            status = True
            Dim myFlatPoly As clsFlatPolygon
            myFlatPoly = TwoDPolyFromVH(theVH)
            ParentAnchor1(0) = myFlatPoly.X(MinIndexF)
            ParentAnchor1(1) = myFlatPoly.Y(MinIndexF)
            ParentAnchor2(0) = myFlatPoly.X(ID2)
            ParentAnchor2(1) = myFlatPoly.Y(ID2)
            ' Only the cut edge between MinIndexF and ID2 is tested against the rest of the
            ' projected outline. A combination passes as soon as that edge crosses nothing.
            ' The polygon is re-projected on every attempt because the retracted positions
            ' change it.
            If myFlatPoly.CountLineCross(ParentAnchor1, ParentAnchor2, MinIndexF, ID2) > 0 Then status = False
            '   Put the vertices back and try the next combination
            If status = False Then
                theVH.AbsorbCoords(MinIndexF, ParentFrom1X, ParentFrom1Y, ParentFrom1Z)
                theVH.AbsorbCoords(ID2, ParentFrom2X, ParentFrom2Y, ParentFrom2Z)
                theVH.AbsorbCoords(ID3, ParentTo1X, ParentTo1Y, ParentTo1Z)
                theVH.AbsorbCoords(ID4, ParentTo2X, ParentTo2Y, ParentTo2Z)
                combo += 1
                If combo = 4 Then combo += 1
                If combo = 6 Then combo += 1
                If combo = 8 Then combo += 2
                If combo Mod 2 = 1 Then theVH.Retract(MinIndexF, False, 0.01)
                If combo Mod 4 > 1 Then theVH.Retract(ID2, True, 0.01)
                If combo Mod 8 > 3 Then theVH.Retract(ID3, False, 0.01)
                If combo Mod 16 > 7 Then theVH.Retract(ID4, True, 0.01)

                If combo > 15 Then GiveUp = True
            End If
            If GiveUp Then Return False
        End While

        If combo > 2 Then DBGMSG("Combo " & combo & " repaired the hole")

        Return True
        '
    End Function


End Module
