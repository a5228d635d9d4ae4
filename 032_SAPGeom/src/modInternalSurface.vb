Imports SAPGeom.modSAPEnums
Imports SAPGeom.modRoomGeom
Imports SAPGeom.modMisc
Imports SAPGeom.modMain
Imports SAPGeom.modAnalyse

Partial Module modInternalSurface

   ''' <summary>
   ''' prstep is ByRef and is advanced by 13 in total when no error occurs.
   ''' </summary>
   Public Sub ProcessInternalWalls(ByRef prstep As Integer)
      'Process the internal walls code. Actions within this should always move the progress bar up a bit here.  I think it'll have to be spread evenly between the sub processes.  No point guessing subdivisions until
      'I've seen how much each sub process takes. 
      'Collect the areas of all internal wall surfaces into the appropriate HLElements
      CollectAllInternalWallAreas()
      If ErrorState Then Exit Sub
      prstep += 1
      ' VB's / operator returns a Double, so prstep / 36 is not truncated. The formula maps 0 to
      ' 36 steps onto 15 to 90; for example, prstep 1 gives about 17.1.
      UpdateProg(15 + 75 * (prstep / 36))
      'Remove the internal walls (including internal surfaces in bathrooms) from the three dimensional model
      RemoveAllInternalWalls(prstep)
      If ErrorState Then Exit Sub
      ' Ten steps match the 0 to 10 range that RemoveAllInternalWalls spreads across dwellings.
      ' prstep is passed ByVal there, so only this line advances the caller's count.
      prstep += 10
      UpdateProg(15 + 75 * (prstep / 36))
      'Merge wall surfaces that were adjacent internal walls
      MergeAllSurfaces(True)
      If ErrorState Then Exit Sub
      prstep += 1
      UpdateProg(15 + 75 * (prstep / 36))
      'Fill any cracks that arise in surfaces that had internal walls removed from them
      FillInAllSurfaceCracks()
      If ErrorState Then Exit Sub
      prstep += 1
      UpdateProg(15 + 75 * (prstep / 36))

   End Sub

   Public Sub CollectAllInternalWallAreas()
      'Find all of the internal wall surfaces in the model, and add their areas to the appropriate HLElements
      Dim DNum As Integer

      'Process each Dwelling
      For DNum = 0 To mySGData.NumDwellings() - 1
         'Quit if an error has occured
         If ErrorState Then Exit Sub
         CollectDwellingInternalWallAreas(mySGData(DNum))
      Next DNum

   End Sub
   Public Sub CollectDwellingInternalWallAreas(myDwel As clsSGDwelling)
      Dim iNum As Integer, numSurvs As Integer
      Dim ThisSurf As clsSGSurface, ThisHLE As SAPGeom.clsSGHeatLossElement
      Dim tKey As clsElementKey, tHLType As SAPGeom.sapHeatLossType

      'Get the number of surfaces in the Dwelling
      numSurvs = myDwel.NumSurfaces()

      'Process each surface in turn
      iNum = 0
      While iNum < numSurvs
         'Cast a reference to the surface
         ThisSurf = myDwel(iNum)

         'Check if this surface needs to be ignored
         If ThisSurf.Ignore OrElse ThisSurf.DetailedType <> sapDetailedType.sdtDGInternalWall Then
            'Leave this surface out
            iNum += 1
         Else
            'This surface is to be manipulated
            If ThisSurf.VH.NumVerts < 3 Then
               'This one is lost at sea, so leave it out and wipe it to make life easier later on
               ThisSurf.Wipe()
               ' Wiped surfaces contribute no area to any heat-loss element.
               iNum += 1
            Else
               'Before measuring the area, we should update the twody edge list because we might have changed things earlier
               ThisSurf.RefreshTwoDPoly()

               'Find the element key for this surface
               Dim myElKey As clsElementKey, myBEKey As sapBEType
               myElKey = Nothing
               ' This is a linear search by GUID, and the first matching key wins.
               For Each tKey In myElementKeyRing
                  If tKey.GUID = ThisSurf.BEGuid Then
                     myElKey = tKey
                     Exit For
                  End If
               Next
               If myElKey Is Nothing Then
                  ' Leaving here skips the remaining surfaces of this dwelling. Areas already
                  ' added for earlier surfaces stay in their elements.
                  Call ErrorAndExit("Data handling error: Didn't find building element.") : Exit Sub
               End If
               'Find the heatlosstype for this surface
               myBEKey = myElKey.SAPType
               tHLType = IdentifyHLType(myBEKey, ThisSurf.SurfType)
               'See if this element already exists
               ThisHLE = myDwel.FindHLElement(tHLType, myElKey.Name)
               If ThisHLE IsNot Nothing Then
                  ThisHLE.GrossArea += Area2DPoly(ThisSurf.VH.TwoDPoly, -1)
                  If ErrorState Then Exit Sub
               Else
                  'Create the HLElement object
                  ThisHLE = New clsSGHeatLossElement
                  ThisHLE.GrossArea = Area2DPoly(ThisSurf.VH.TwoDPoly, -1)
                  ThisHLE.Name = myElKey.Name
                  ThisHLE.HLType = tHLType
                  ThisHLE.UValue = myElKey.UValue
                  ThisHLE.KappaValue = myElKey.KappaValue
                  myDwel.AddHLElementLast(ThisHLE)
               End If
               'Move on to the next surface
               iNum += 1
            End If
         End If
      End While
   End Sub
   Public Sub RemoveAllInternalWalls(ByVal prstep As Integer)
      'Remove internal wall areas from every dwelling
      Dim DNum As Integer, fprstep As Single

      For DNum = 0 To mySGData.NumDwellings - 1
         'Quit if an error has occured
         If ErrorState Then Exit Sub

         'Process this dwelling
         RemoveDwellingInternalWalls(mySGData(DNum))

         'Update progress
         fprstep = (10 * (DNum + 1)) / mySGData.NumDwellings()
         ' fprstep climbs from 10/N after the first dwelling to 10 after the last. For example, 4
         ' dwellings give 2.5, 5, 7.5 and 10. The loop body only runs when N is at least 1, so
         ' there is no division by zero.
         UpdateProg(15 + 75 * (prstep + fprstep) / 36)

      Next DNum

   End Sub
   Public Sub FillInAllSurfaceCracks()
      'Fill cracks in all surfaces that have been merged or had internal walls removed
      Dim DNum As Integer

      'Process each Dwelling
      For DNum = 0 To mySGData.NumDwellings() - 1
         'Quit if an error has occured
         If ErrorState Then Exit Sub
         'Process this dwelling
         FillInDwellingSurfaceCracks(mySGData(DNum))
      Next DNum

   End Sub
   Public Sub FillInDwellingSurfaceCracks(ByVal myDwel As clsSGDwelling)
      'England SAP 7.1
      Dim iNum As Integer, numSurvs As Integer
      Dim ThisSurf As clsSGSurface

      'Get the number of surfaces in the Dwelling
      numSurvs = myDwel.NumSurfaces()

      'Process each surface in turn
      iNum = 0
      While iNum < numSurvs
         'Cast a reference to the surface
         ThisSurf = myDwel(iNum)

         'Check if this surface needs to be processed
         'England SAP 7.1 - targets volume 2
         If Not (ThisSurf.AdjustedForIntWalls OrElse ThisSurf.HasMerged) Then
            'This surface is to be ignored or its integrity is as it stands
            iNum += 1
         ElseIf ThisSurf.Ignore Then
            'This surface is to be ignored 
            iNum += 1
         Else
            'This surface is to be manipulated - remove dartboards
            FillSurfaceCracks(ThisSurf)
            ' Leaving with ErrorState set makes FillInAllSurfaceCracks skip the remaining
            ' dwellings.
            If ErrorState Then Exit While
            iNum += 1
         End If
      End While
   End Sub
   Public Sub FillSurfaceCracks(ThisSurf As clsSGSurface)
      'Need to alter this surface's vertex list to fill cracks of less than 20cm
      Dim Cnt As Integer, j As Integer, k As Integer, l As Integer
      Dim Pt1() As Single, Pt2() As Single, Pt3() As Single, Pt4() As Single
      Dim NewNVerts As Integer, OldNVerts As Integer
      Dim ResolvedContainedCracks As Boolean
      Dim thisSearchWidth As Single

      'Kick off by purging ultra small vector changes from the surface
      ThisSurf.VH.PurgeRedundant(False, 0.0001, 0.01)
      ThisSurf.VH.Magnetise(0.1)
      ThisSurf.VH.PurgeRedundant(False, 0.001, 0.02)
      ' Ignore is set but processing continues. With so few vertices, the check at the top of the
      ' main loop exits on the first pass.
      If ThisSurf.VH.NumVerts < 3 Then
         ThisSurf.Ignore = True
      End If

      'Initialise
      ResolvedContainedCracks = False
      thisSearchWidth = 0.001
      ' Division walls are searched with a 0.2 m width. Other surfaces only match points within
      ' 0.001 m.
      If ThisSurf.DetailedType = sapDetailedType.sdtDGDivisionWall Then thisSearchWidth = 0.2

      'Main loop for reprocessing cracks
Restart:
      ' The loop only ends through four or fewer vertices, a second failed disentangle, or a pass
      ' whose cleanup leaves the vertex count unchanged. Every repair jumps to Restart because
      ' dropping vertices shifts all later indices and OldNVerts.
      Do Until 1 = 2
         'Do we need to repeat this?
         'Search all coordinates
         Cnt = 0
         OldNVerts = ThisSurf.VH.NumVerts
         ' Restart lands here, so this also ends processing when a repair leaves the surface with
         ' too few vertices.
         If OldNVerts <= 4 Then
            'Too few vertices to hold a crack
            ThisSurf.VH.PurgeRedundant(False, 0.0001, 0.01)
            Exit Sub
         End If
         Do Until Cnt >= OldNVerts
            Pt1 = Nothing : Pt2 = Nothing : Pt3 = Nothing : Pt4 = Nothing
            'OK firstly form a vector from this vertex
            ReDim Pt1(2)
            Pt1(0) = ThisSurf.VH(Cnt, 0)
            Pt1(1) = ThisSurf.VH(Cnt, 1)
            Pt1(2) = ThisSurf.VH(Cnt, 2)
            'Try every other edge until we find another that overlaps it
            j = Cnt + 1
            If j = OldNVerts Then j = 0
            ReDim Pt2(2)
            Pt2(0) = ThisSurf.VH(j, 0)
            Pt2(1) = ThisSurf.VH(j, 1)
            Pt2(2) = ThisSurf.VH(j, 2)
            k = j + 1
            Do Until k >= OldNVerts
               'otherwise, find the other edge
               If k = OldNVerts Then k = 0
               ReDim Pt3(2)
               Pt3(0) = ThisSurf.VH(k, 0)
               Pt3(1) = ThisSurf.VH(k, 1)
               Pt3(2) = ThisSurf.VH(k, 2)
               l = k + 1
               If l = OldNVerts Then l = 0
               ReDim Pt4(2)
               Pt4(0) = ThisSurf.VH(l, 0)
               Pt4(1) = ThisSurf.VH(l, 1)
               Pt4(2) = ThisSurf.VH(l, 2)
               ' Edge k to l closes back onto the start vertex, so every other edge has been
               ' tried. 999999 just pushes k past OldNVerts to end the inner loop.
               If l = Cnt Then
                  'We've traversed the whole list and not found a good match
                  k = 999999
               Else
                  'Check if this vector overlaps
                  'First check if these lines overlap
                  If PointIsWithin3D(0.2, Pt1, Pt4) AndAlso PointIsWithin3D(0.2, Pt2, Pt3) Then
                     'We have a serious crack - these lines are overlapping and the gap's less than 20cm
                     'Was there actual overlap?
                     If k - j = 1 OrElse (k = 0 AndAlso j = OldNVerts - 1) Then
                        AddDebugCommentToLogFile("INFO: Filled in a crack of length " & ThisSurf.VH.Separation(Cnt, j) & "m in a surface of type " & EnumToStringDetailedType(ThisSurf.DetailedType) & ".")
                        'Yes so delete vertices as appropriate
                        ThisSurf.VH.DropVertex(j, False)
                        ' After the first drop, the old vertex after j now sits at index j. If j
                        ' was the last index, that vertex has wrapped to 0.
                        If j = ThisSurf.VH.NumVerts Then j = 0
                        ThisSurf.VH.DropVertex(j, False)
                        ThisSurf.VH.Magnetise(0.2) : ThisSurf.VH.PurgeRedundant(False, 0.0001, 0.01)
                        'Check if the process eliminated the surface
                        If ThisSurf.VH.NumVerts < 3 Then
                           ThisSurf.Ignore = True
                           AddDebugCommentToLogFile("WARNING: Filling cracks eliminated a surface")
                           GoTo Restart
                        Else
                           'Things have changed so start the whole process again
                           GoTo Restart
                        End If
                     Else
                        'This is a horrible calculation ny SAP console says it gets fixed so fix it!
                        AddDebugCommentToLogFile("INFO: Filled in a SERIOUS crack of length " & ThisSurf.VH.Separation(Cnt, j) & "m in a surface of type " & EnumToStringDetailedType(ThisSurf.DetailedType) & ".")
                        ThisSurf.VH.FillSeriousCrack(j, k, ThisSurf, 0.2)
                        ThisSurf.VH.Magnetise(0.2) : ThisSurf.VH.PurgeRedundant(False, 0.0001, 0.01)
                        If ThisSurf.VH.NumVerts < 3 Then
                           ThisSurf.Ignore = True
                           AddDebugCommentToLogFile("WARNING: Filling cracks eliminated a surface")
                           GoTo Restart
                        Else
                           'Things have changed so start the whole process again
                           GoTo Restart
                        End If
                     End If
                  ElseIf PointIsWithin3D(thisSearchWidth, Pt1, Pt4) Then
                     ' Here edges Cnt, j and k form a short loop that closes back near Pt1, so the
                     ' two middle vertices, j and the old k, are dropped.
                     If k = j + 1 OrElse (k = 0 AndAlso j = OldNVerts - 1) Then
                        'If two adjacent points are close together we want to bridge the gap but not join the lines
                        'I'm not going to do this in the case of a serious crack
                        AddDebugCommentToLogFile("INFO: Filled in a small suspected crack of length " & ThisSurf.VH.Separation(Cnt, j) & "m in a surface of type " & EnumToStringDetailedType(ThisSurf.DetailedType) & ".")
                        'drop one vertex and magnetise the other so things line up
                        ThisSurf.VH.DropVertex(j, False)
                        ThisSurf.VH.DropVertex(j, False)    'drop yet another, by the time you've dropped j the old k becomes the new j
                        ThisSurf.VH.Magnetise(0.1) : ThisSurf.VH.PurgeRedundant(False, 0.0001, 0.01)
                        GoTo Restart
                     Else
                        'Are these elements even vaguely on top of one another
                        If PointIsWithin3D(0.001, Pt1, Pt4) Then
                           'Yes - so sort them out
                           j = Cnt : k = l
                           'OK so sort this out by dropping everything between j and k
                           AddDebugCommentToLogFile("INFO: Filled in a large suspected crack of length " & ThisSurf.VH.Separation(Cnt, j) & "m in a surface of type " & EnumToStringDetailedType(ThisSurf.DetailedType) & ".")
                           ThisSurf.VH.FillSeriousCrack(j, k, ThisSurf, 0.1)
                           ThisSurf.VH.Magnetise(0.1) : ThisSurf.VH.PurgeRedundant(False, 0.0001, 0.01)
                           'Check if the process eliminated the surface
                           If ThisSurf.VH.NumVerts < 3 Then
                              ThisSurf.Ignore = True
                              AddDebugCommentToLogFile("WARNING: Filling cracks eliminated a surface")
                              GoTo Restart
                           Else
                              'Things have changed so start the whole process again
                              GoTo Restart
                           End If
                        End If
                     End If
                  ElseIf PointIsWithin3D(thisSearchWidth, Pt1, Pt3) AndAlso (k = j + 1 OrElse (k = 0 AndAlso j = OldNVerts - 1)) Then
                     'Two points which are adjacent are close together - drop one needed to drop one
                     AddDebugCommentToLogFile("INFO: Filled in a triangular crack of length " & ThisSurf.VH.Separation(Cnt, j) & "m in a surface of type " & EnumToStringDetailedType(ThisSurf.DetailedType) & ".")
                     ' Pt3 is the vertex two after Cnt, so Cnt and k nearly coincide and vertex j
                     ' is the tip of a spike.
                     ThisSurf.VH.DropVertex(j, False)
                     ThisSurf.VH.Magnetise(0.1) : ThisSurf.VH.PurgeRedundant(False, 0.0001, 0.01)
                     GoTo Restart
                  Else
                     'Special check if the lines, in total lie within each other, but the vertices don't overlap
                     Dim LineA(,) As Single, LineB(,) As Single
                     LineA = GetLineFromVH(ThisSurf.VH, Cnt)
                     LineB = GetLineFromVH(ThisSurf.VH, k)
                     If LinesAreColinearWithOverlap(LineA, LineB) Then
                        'Special serious crack
                        j = Math.Min(Cnt, l)
                        k = Math.Max(Cnt, l)
                        ThisSurf.VH.FillSeriousCrack(j, k, ThisSurf, 0.1)
                        AddDebugCommentToLogFile("INFO: Identified a serious crack from two overlapping lines and fixed it")
                        ThisSurf.VH.Magnetise(0.1) : ThisSurf.VH.PurgeRedundant(False, 0.0001, 0.01)
                        'Check if the process eliminated the surface
                        If ThisSurf.VH.NumVerts < 3 Then
                           ThisSurf.Ignore = True
                           AddDebugCommentToLogFile("WARNING: Filling cracks eliminated a surface")
                           GoTo Restart
                        Else
                           'Things have changed so start the whole process again
                           GoTo Restart
                        End If
                     End If
                  End If
               End If
               'If we've got here then nothing matched up, so try again
               k += 1
            Loop
            Cnt += 1
         Loop
         'If this surface gets messed up by RemoveDoublingBack we need to try and correct it back to something resembling sanity
         NewNVerts = ThisSurf.VH.NumVerts

         'Sort the mess out
         If Not DisentangleVH(ThisSurf.VH, True) Then
            ' Restart never resets ResolvedContainedCracks, so the looser 0.3 snap gets one retry
            ' per surface. A second failure stops the run through ErrorAndExit.
            If ResolvedContainedCracks Then
               Call ErrorAndExit("Failed to process surface geometry.")
               Exit Sub
            Else
               ResolvedContainedCracks = True
               ThisSurf.VH.PurgeRedundant(False, 0.0001, 0.01) : ThisSurf.VH.Magnetise(0.3) : ThisSurf.VH.PurgeRedundant(False, 0.0001, 0.01)
            End If
         Else
            ThisSurf.VH.PurgeRedundant(False, 0.0001, 0.01) : ThisSurf.VH.Magnetise(0.1) : ThisSurf.VH.PurgeRedundant(False, 0.001, 0.01)
            ' Only horizontal surfaces, at inclination 0 or 180, get RemoveDoublingBack.
            If ThisSurf.Inclination = 0 OrElse ThisSurf.Inclination = 180 Then
               'these don't go into walls and hence shouldn't suffer from the below process
               ThisSurf.VH.RemoveDoublingBack() : ThisSurf.VH.PurgeRedundant(False, 0.0001, 0.01)
            End If
            ' A stable vertex count after cleanup ends the loop. Any change sends the surface back
            ' for another full crack scan.
            If ThisSurf.VH.NumVerts = NewNVerts Then Exit Do
         End If
      Loop
   End Sub
   ''' <summary>
   ''' Returns True if any endpoint of Line1 lies within tolerance of any endpoint of Line2. Each
   ''' line is a 2x3 array with the start in row 0 and the end in row 1. Lines that overlap only
   ''' along their interiors return False.
   ''' </summary>
   Public Function LinesAreWithin(ByVal tolerance As Single, ByVal Line1(,) As Single, ByVal Line2(,) As Single) As Boolean
      Dim aPt(2) As Single, bPt(2) As Single, cPt(2) As Single, dPt(2) As Single

      aPt(0) = Line1(0, 0) : aPt(1) = Line1(0, 1) : aPt(2) = Line1(0, 2)
      bPt(0) = Line1(1, 0) : bPt(1) = Line1(1, 1) : bPt(2) = Line1(1, 2)
      cPt(0) = Line2(0, 0) : cPt(1) = Line2(0, 1) : cPt(2) = Line2(0, 2)
      dPt(0) = Line2(1, 0) : dPt(1) = Line2(1, 1) : dPt(2) = Line2(1, 2)
      If PointIsWithin3D(tolerance, aPt, cPt) Then
         LinesAreWithin = True
      ElseIf PointIsWithin3D(tolerance, aPt, dPt) Then
         LinesAreWithin = True
      ElseIf PointIsWithin3D(tolerance, bPt, cPt) Then
         LinesAreWithin = True
      ElseIf PointIsWithin3D(tolerance, bPt, dPt) Then
         LinesAreWithin = True
      Else
         LinesAreWithin = False
      End If
   End Function
   Public Sub AdjustSurfForIntWall(ByVal intWall As clsSGSurface, ByVal IWEdge As Integer, ByVal otherSurf As clsSGSurface, ByVal OSEdge As Integer, ByVal SurfNums() As Single)
      'England SAP 7.1
      'This sub takes an internal wall surface and takes the other surface and moves the supplied vertex onto the plane of the extended internal wall surface's nearest edge
      Dim intWallCorners(,) As Single
      Dim a As Single, b As Single, c As Single, d As Single
      Dim tX1 As Single, tY1 As Single, tZ1 As Single
      Dim tX2 As Single, tY2 As Single, tZ2 As Single
      Dim tX0 As Single, tY0 As Single, tZ0 As Single
      Dim tX3 As Single, tY3 As Single, tZ3 As Single
      Dim pX As Single, pY As Single, pZ As Single
      Dim vX As Single, vY As Single, vZ As Single
      Dim scl As Single
      Dim Ignore1 As Boolean = False, Ignore2 As Boolean = False
      Dim cr As Integer, StartCr As Integer

      ' This is set before any exit, so even a surface that reaches NoMove is later picked up by
      ' FillInDwellingSurfaceCracks.
      otherSurf.AdjustedForIntWalls = True

      a = SurfNums(0) : b = SurfNums(1) : c = SurfNums(2) : d = SurfNums(3)
      'Find the two end coordinates of the internal wall surface
      intWallCorners = GetLineFromVH(intWall.VH, IWEdge)

      'Find the effected vertex and the vertices before and after it
      tX1 = otherSurf.VH(OSEdge, 0) : tY1 = otherSurf.VH(OSEdge, 1) : tZ1 = otherSurf.VH(OSEdge, 2)
      ' The previous index wraps to the last vertex when OSEdge is 0.
      cr = OSEdge - 1 : If cr < 0 Then cr = otherSurf.VH.NumVerts - 1
      tX0 = otherSurf.VH(cr, 0) : tY0 = otherSurf.VH(cr, 1) : tZ0 = otherSurf.VH(cr, 2)
      cr = OSEdge + 1
      If cr = otherSurf.VH.NumVerts Then cr = 0
      tX2 = otherSurf.VH(cr, 0) : tY2 = otherSurf.VH(cr, 1) : tZ2 = otherSurf.VH(cr, 2)
      cr += 1
      If cr = otherSurf.VH.NumVerts Then cr = 0
      tX3 = otherSurf.VH(cr, 0) : tY3 = otherSurf.VH(cr, 1) : tZ3 = otherSurf.VH(cr, 2)

      'Update the vertex in question to match the plane of the internal wall
      'Vertex 1 - may move
      'We need vectors in order to identify a plane's new height
      pX = tX0 : vX = tX1 - tX0
      pY = tY0 : vY = tY1 - tY0
      pZ = tZ0 : vZ = tZ1 - tZ0
      'Skip colinear vector corners
      cr = OSEdge
      StartCr = cr
      ' An edge with no horizontal extent has no heading, so step back through earlier vertices
      ' until one has. A full circuit back to StartCr means every edge is vertical, and nothing is
      ' moved.
      Do While vX = 0 AndAlso vY = 0
         cr -= 1 : If cr < 0 Then cr = otherSurf.VH.NumVerts - 1
         tX0 = otherSurf.VH(cr, 0) : tY0 = otherSurf.VH(cr, 1) : tZ0 = otherSurf.VH(cr, 2)
         pX = tX0 : vX = tX1 - tX0
         pY = tY0 : vY = tY1 - tY0
         pZ = tZ0 : vZ = tZ1 - tZ0
         If cr = StartCr AndAlso vX = 0 AndAlso vY = 0 Then GoTo NoMove
      Loop
      'Scale the vector according to the original edge length to hold distances constant
      scl = (-d - a * pX - b * pY - c * pZ) / (a * vX + b * vY + c * vZ)
      'Find this direction's heading and see if its close to the internal wall surface's heading
      'We don't want this edge to head off all directional
      Dim dts As Single = GetLineHeading(tX0, tY0, tX1, tY1)
      If AngleDifference(dts, intWall.Orientation) > 70 AndAlso AngleDifference(dts, intWall.Orientation) < 110 Then
         Ignore1 = True
         ' With scl = 1 the result is pX + vX, which is the original vertex. An edge within 20
         ' degrees of square to the wall's orientation is therefore left where it is rather than
         ' stretched onto the plane.
         scl = 1
      End If
      tX1 = pX + vX * scl : tY1 = pY + vY * scl : tZ1 = pZ + vZ * scl

      'Vertex 2 - the vertex we're changing
      pX = tX3 : vX = tX2 - tX3
      pY = tY3 : vY = tY2 - tY3
      pZ = tZ3 : vZ = tZ2 - tZ3
      'Find the next non-colinear point
      cr = OSEdge + 1 : If cr = otherSurf.VH.NumVerts Then cr = 0
      Do While vX = 0 AndAlso vY = 0
         'Move on to the next point
         cr += 1
         If cr = otherSurf.VH.NumVerts Then cr = 0
         tX3 = otherSurf.VH(cr, 0) : tY3 = otherSurf.VH(cr, 1) : tZ3 = otherSurf.VH(cr, 2)
         pX = tX3 : vX = tX2 - tX3
         pY = tY3 : vY = tY2 - tY3
         pZ = tZ3 : vZ = tZ2 - tZ3
      Loop
      'Correct the heading of this edge
      'Scale the vector according to the original edge length to hold distances constant
      scl = (-d - a * pX - b * pY - c * pZ) / (a * vX + b * vY + c * vZ)
      dts = GetLineHeading(tX3, tY3, tX2, tY2)
      If AngleDifference(dts, intWall.Orientation) > 70 AndAlso AngleDifference(dts, intWall.Orientation) < 110 Then
         Ignore2 = True
         scl = 1
      End If
      tX2 = pX + vX * scl : tY2 = pY + vY * scl : tZ2 = pZ + vZ * scl

      ' A set flag means that edge kept its original vertex instead of reaching the plane. On
      ' vertical surfaces (inclination 90) nothing is moved, only logged.
      If Ignore1 OrElse Ignore2 Then
         'There is something dodgy going on here; treat this with caution! Ignore it and hope for the best... I need to introduce some severe measures here
         If otherSurf.Inclination = 90 Then
            AddDebugCommentToLogFile("INFO: Skipped resolving a shallow-angled junction with a removed internal wall")
         ElseIf Ignore1 AndAlso Ignore2 Then
            'We can't handle this yet
            DBGMSG("We can't handle this yet, let's ignore it and hope nothing bad happens")
         ElseIf Ignore1 AndAlso (Not Ignore2) Then
            'Move vertex 2
            cr = OSEdge + 1 : If cr = otherSurf.VH.NumVerts Then cr = 0
            ' Vertex 2 takes its projected position. Vertex 1's side is then rebuilt from the
            ' wall's end corner (row 1), projected along the wall's unit vector, with darts toward
            ' newP inserted after OSEdge.
            otherSurf.VH.AbsorbCoords(cr, tX2, tY2, tZ2)
            'Drop a dart into vertex1
            Dim newP() As Single = otherSurf.CalculateSmartDartTarget(OSEdge, intWallCorners(1, 0), intWallCorners(1, 1), intWallCorners(1, 2), 0.2)
            otherSurf.InsertTargettedDartAfter(OSEdge, newP, False)
            'Reset the loop parameters
            pX = intWallCorners(1, 0) : vX = intWall.UnitVector(0)
            pY = intWallCorners(1, 1) : vY = intWall.UnitVector(1)
            pZ = intWallCorners(1, 2) : vZ = intWall.UnitVector(2)
            'Find the relevant projection using this plane
            scl = (-d - a * pX - b * pY - c * pZ) / (a * vX + b * vY + c * vZ)
            'Scale the vector according to the original edge length to hold distances constant
            tX1 = pX + vX * scl : tY1 = pY + vY * scl : tZ1 = pZ + vZ * scl
            'Move the next vertex and drop the dart
            otherSurf.VH.AbsorbCoords(OSEdge + 1, tX1, tY1, tZ1)
            otherSurf.InsertTargettedDartAfter(OSEdge, newP, False)
            otherSurf.VH.PurgeRedundant(False, 0.0001, 0.01)
         ElseIf (Not Ignore1) AndAlso Ignore2 Then
            'Move vertex 1
            otherSurf.VH.AbsorbCoords(OSEdge, tX1, tY1, tZ1)
            Dim newP() As Single = otherSurf.CalculateSmartDartTarget(OSEdge, intWallCorners(0, 0), intWallCorners(0, 1), intWallCorners(0, 2), 0.2)
            otherSurf.InsertTargettedDartAfter(OSEdge, newP, False)
            otherSurf.InsertTargettedDartAfter(OSEdge, newP, False) 'Add doubled up edge at the beginning
            'Reset the loop parameters
            pX = intWallCorners(0, 0) : vX = intWall.UnitVector(0)
            pY = intWallCorners(0, 1) : vY = intWall.UnitVector(1)
            pZ = intWallCorners(0, 2) : vZ = intWall.UnitVector(2)
            'Find the relevant projection using this plane
            scl = (-d - a * pX - b * pY - c * pZ) / (a * vX + b * vY + c * vZ)
            'Scale the vector according to the original edge length to hold distances constant
            tX1 = pX + vX * scl : tY1 = pY + vY * scl : tZ1 = pZ + vZ * scl
            'Move the next vertex
            otherSurf.VH.AbsorbCoords(OSEdge + 1, tX1, tY1, tZ1)
            otherSurf.VH.PurgeRedundant(False, 0.0001, 0.01)
         End If
      Else
         'We're fine - move both vertices onto the plane of the internal wall
         otherSurf.VH.AbsorbCoords(OSEdge, tX1, tY1, tZ1)

         'Change the next vertex
         cr = OSEdge + 1
         If cr = otherSurf.VH.NumVerts Then cr = 0
         otherSurf.VH.AbsorbCoords(cr, tX2, tY2, tZ2)
      End If
NoMove:
   End Sub
End Module
