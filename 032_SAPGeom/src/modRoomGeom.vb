' Plane geometry helpers for surfaces held as clsSGVertexHolder (3D vertices) and clsFlatPolygon
' (2D vertices). They cover surface normals and angles, segment crossing, polygon turning
' direction, polygon area, removal of self-crossing "twists", plane equations and a stacked-wall
' test. Area flows Area2DPoly → PlanAreaComplexShape → IsPolygonEar →
' LineEquationFromPoints/CompareCoordToLine, then TriangleAreaFromCoords. GetLineHeading,
' Area2DPoly, DisentangleVH and IsPolygonEar share one convention: a heading is 0 toward +y and 90
' toward +x. A vertex's turn is outgoing heading minus incoming, folded into (-180, 180], so a
' simple counterclockwise loop sums to -360 and a clockwise one to +360.
Option Strict On
Option Explicit On

Partial Module modRoomGeom

    'Assumes that vertices are ordered counterclockwise
    Function JustAngles(ByVal myVH As clsSGVertexHolder) As Single()

        ' Element 0 of the result is the azimuth of the surface normal in degrees and element 1
        ' its polar angle from +z; both are set only after the swap at the end.
        Dim myAngles(1) As Single
        Dim myMainVert As Long
        Dim myForeVert As Long
        Dim myAftVert As Long

        ' The normal is taken from the vertex returned by TipLargestTriangle and its two
        ' neighbours.
        myMainVert = myVH.TipLargestTriangle

        ' Neighbour indices wrap around the closed loop: vertex 0's predecessor is the last
        ' vertex, and the last vertex's successor is 0.
        myForeVert = myMainVert - 1
        If myForeVert < 0 Then
            myForeVert = myVH.NumVerts - 1
        End If

        myAftVert = myMainVert + 1
        If myAftVert = myVH.NumVerts Then
            myAftVert = 0
        End If

        'determine the polar angle made by the three vertices
        Dim x0 As Single
        Dim y0 As Single
        Dim z0 As Single

        Dim x1 As Single
        Dim y1 As Single
        Dim z1 As Single

        Dim x2 As Single
        Dim y2 As Single
        Dim z2 As Single

        x0 = myVH(myForeVert, 0)
        x1 = myVH(myMainVert, 0)
        x2 = myVH(myAftVert, 0)
        y0 = myVH(myForeVert, 1)
        y1 = myVH(myMainVert, 1)
        y2 = myVH(myAftVert, 1)
        z0 = myVH(myForeVert, 2)
        z1 = myVH(myMainVert, 2)
        z2 = myVH(myAftVert, 2)

        'make sure that three points are not colinear
        If x0 * y1 * z2 + y0 * z1 * x2 + z0 * x1 * y2 - z0 * y1 * x2 - y0 * x1 * z2 - x0 * z1 * y2 = 0 Then
            ' The determinant tested above is zero when the three position vectors lie in a plane
            ' through the origin. Adding the same unit shift to all three points (x, then y, then
            ' z) leaves their edge vectors, and hence the normal below, unchanged.
            x0 += 1
            x1 += 1
            x2 += 1
            If x0 * y1 * z2 + y0 * z1 * x2 + z0 * x1 * y2 - z0 * y1 * x2 - y0 * x1 * z2 - x0 * z1 * y2 = 0 Then
                y0 += 1
                y1 += 1
                y2 += 1
                If x0 * y1 * z2 + y0 * z1 * x2 + z0 * x1 * y2 - z0 * y1 * x2 - y0 * x1 * z2 - x0 * z1 * y2 = 0 Then
                    z0 += 1
                    z1 += 1
                    z2 += 1
                End If
            End If
        End If

        Dim xi As Single
        Dim yi As Single
        Dim zi As Single

        Dim myPolar As Single

        ' (xi, yi, zi) are cofactor determinants equal to the cross product (P1−P0)×(P2−P0), i.e.
        ' the normal. For (0,0,0), (1,0,0), (0,1,0) this gives (0,0,1).
        xi = (y1 * z2 + y0 * z1 + z0 * y2 - z0 * y1 - y0 * z2 - z1 * y2)
        yi = (x0 * z2 + z1 * x2 + z0 * x1 - z0 * x2 - x1 * z2 - x0 * z1)
        zi = (x0 * y1 + y0 * x2 + x1 * y2 - y1 * x2 - y0 * x1 - x0 * y2)

        ' Azimuth is measured from +y toward +x. Normal (0,1,0) gives 0. Normal (0,0,1) gives 180,
        ' because yi = 0 is not > 0. Normal (1,0,0) divides by a zero Single, giving infinity, and
        ' Atan of that is π/2, so the result is 90. Negative yi adds π to reach the opposite
        ' half-plane.
        If xi = 0 Then
            If yi > 0 Then
                myAngles(1) = 0
            Else
                myAngles(1) = CSng(Math.PI)
            End If
        Else
            myAngles(1) = CSng(Math.Atan(CDbl(xi / yi)))
            If yi < 0 Then
                myAngles(1) = CSng(CDbl(myAngles(1)) + Math.PI)
            End If
        End If

        ' The polar angle is the arccosine of the normal's z share of its length: (0,0,1) gives 0
        ' degrees (a horizontal surface) and (0,1,0) gives 90.
        myPolar = zi / Hypot(xi, yi, zi)
        myPolar = CSng(Math.Acos(CDbl(myPolar)))

        'convert from radians to degrees
        myAngles(1) = CSng(CDbl(myAngles(1)) * (180 / Math.PI))
        myPolar = CSng(CDbl(myPolar) * (180 / Math.PI))

        ' Slot 1 held the azimuth during the calculation; it is moved to slot 0 so that slot 1 can
        ' take the polar angle.
        myAngles(0) = myAngles(1)
        myAngles(1) = myPolar

        Return myAngles

    End Function

    Function HamiltonProduct(ByVal quad1() As Single, ByVal quad2() As Single) As Single()

        ' Quaternion product with element 0 as the scalar part and elements 1–3 as the i, j, k
        ' parts. The order of the arguments matters, since the product is not commutative.
        Dim prodQuad(3) As Single

        Dim a1 As Single
        Dim b1 As Single
        Dim c1 As Single
        Dim d1 As Single
        Dim a2 As Single
        Dim b2 As Single
        Dim c2 As Single
        Dim d2 As Single


        a1 = quad1(0)
        b1 = quad1(1)
        c1 = quad1(2)
        d1 = quad1(3)
        a2 = quad2(0)
        b2 = quad2(1)
        c2 = quad2(2)
        d2 = quad2(3)

        ' Worked check: quad1 = (0,1,0,0) (i) and quad2 = (0,0,1,0) (j) give (0,0,0,1) (k), while
        ' swapping the arguments gives −k.
        prodQuad(0) = a1 * a2 - b1 * b2 - c1 * c2 - d1 * d2
        prodQuad(1) = a1 * b2 + b1 * a2 + c1 * d2 - d1 * c2
        prodQuad(2) = a1 * c2 - b1 * d2 + c1 * a2 + d1 * b2
        prodQuad(3) = a1 * d2 + b1 * c2 - c1 * b2 + d1 * a2

        Return prodQuad

    End Function

    'Do these two edges cross?
    Function EdgesCross(ByVal edge1(,) As Single, ByVal edge2(,) As Single, ByRef crossX As Single, ByRef crossY As Single) As Boolean

        ' Each edge array holds its start point in row 0 and its end point in row 1, with column 0
        ' as x and column 1 as y. The crossing point is passed back through crossX/crossY.
        Dim myPoint1(1) As Single
        Dim myPoint2(1) As Single
        Dim myPoint3(1) As Single
        Dim myPoint4(1) As Single

        myPoint1(0) = edge1(0, 0)
        myPoint1(1) = edge1(0, 1)
        myPoint2(0) = edge1(1, 0)
        myPoint2(1) = edge1(1, 1)

        myPoint3(0) = edge2(0, 0)
        myPoint3(1) = edge2(0, 1)
        myPoint4(0) = edge2(1, 0)
        myPoint4(1) = edge2(1, 1)

        Return LinesCross(myPoint1, myPoint2, myPoint3, myPoint4, crossX, crossY)

    End Function

    'Do these two lines cross?
    Function LinesCross(ByVal Point1() As Single, ByVal Point2() As Single, ByVal Point3() As Single, ByVal Point4() As Single, Optional ByRef CrossX As Single = Nothing, Optional ByRef CrossY As Single = Nothing) As Boolean

        Dim myEq1() As Single
        Dim myEq2() As Single
        Dim OnTopOfEachOther As Boolean

        'first establish some line equations
        myEq1 = LineEquationFromPoints(Point1, Point2)
        myEq2 = LineEquationFromPoints(Point3, Point4)

        ' Line equations are (slope, y-intercept, 0), or (x, 0, 1) for a vertical line. Two
        ' verticals, or two slopes within 0.0001 of each other, never report a crossing, even when
        ' the segments overlap along one line.
        If myEq1(2) = 1 AndAlso myEq2(2) = 1 Then
            Return False 'parallel verticals
        ElseIf myEq1(2) = 0 AndAlso myEq2(2) = 0 AndAlso IsWithin(0.0001, myEq1(0), myEq2(0)) Then
            Return False 'parallel non verticals
        End If

        Dim i0 As Single
        Dim i1 As Single
        Dim j0 As Single
        Dim j1 As Single

        ' i0..i1 and j0..j1 are the x-extents of the two segments; a vertical segment's extent
        ' collapses to its single x. CrossX is written here, before any range test, so a caller
        ' can see it changed even when False is returned.
        If myEq1(2) = 1 Then
            i0 = Point1(0)
            i1 = Point1(0)
            j0 = Math.Min(Point3(0), Point4(0))
            j1 = Math.Max(Point3(0), Point4(0))
            CrossX = Point1(0)
        ElseIf myEq2(2) = 1 Then
            i0 = Math.Min(Point1(0), Point2(0))
            i1 = Math.Max(Point1(0), Point2(0))
            j0 = Point3(0)
            j1 = Point3(0)
            CrossX = Point3(0)
        Else
            i0 = Math.Min(Point1(0), Point2(0))
            i1 = Math.Max(Point1(0), Point2(0))
            j0 = Math.Min(Point3(0), Point4(0))
            j1 = Math.Max(Point3(0), Point4(0))
            ' Solving m1·x + b1 = m2·x + b2 gives x = (b2 − b1)/(m1 − m2). For (0,0)-(2,2) and
            ' (0,2)-(2,0): slopes 1 and −1, intercepts 0 and 2, so x = 2/2 = 1.
            CrossX = (myEq2(1) - myEq1(1)) / (myEq1(0) - myEq2(0))
        End If

        ' If the x-extents do not overlap, the segments cannot meet, whatever the infinite lines
        ' do.
        If i1 < j0 OrElse j1 < i0 Then
            Return False
        Else

            Dim whichRange0 As Single
            Dim whichRange1 As Single

            whichRange0 = Math.Max(i0, j0)
            whichRange1 = Math.Min(i1, j1)

            ' The crossing must lie strictly inside the shared x-range, or within 0.0001 of it;
            ' the second case is logged. A vertical segment's range is a single value, so the
            ' strict test cannot hold there and the tolerance branch decides.
            If CrossX > whichRange0 AndAlso CrossX < whichRange1 Then
                OnTopOfEachOther = True
            ElseIf CrossX + 0.0001 > whichRange0 AndAlso CrossX < whichRange1 + 0.0001 Then
                AddDebugCommentToLogFile("INFO: Slight fudge for resolving simple twist")
                OnTopOfEachOther = True
            ElseIf myEq1(2) = 1 OrElse myEq2(2) = 1 Then
                If CrossX = whichRange0 Then
                    OnTopOfEachOther = True
                End If
            End If

            ' CrossY comes from the non-vertical line's equation; a vertical line's equation holds
            ' no y information. In the example above, CrossY = 1·1 + 0 = 1.
            If OnTopOfEachOther Then
                If myEq1(2) = 1 Then
                    CrossY = CrossX * myEq2(0) + myEq2(1)
                Else
                    CrossY = CrossX * myEq1(0) + myEq1(1)
                End If
            Else
                Return False
            End If

            Dim i2 As Single
            Dim i3 As Single
            Dim j2 As Single
            Dim j3 As Single

            ' The y-extents are checked as well, because the x test alone accepts points on the
            ' infinite lines outside a segment's vertical span.
            i2 = Math.Min(Point1(1), Point2(1))
            i3 = Math.Max(Point1(1), Point2(1))
            j2 = Math.Min(Point3(1), Point4(1))
            j3 = Math.Max(Point3(1), Point4(1))

            Dim overlap0 As Single
            Dim overlap1 As Single

            overlap0 = Math.Max(i2, j2)
            overlap1 = Math.Min(i3, j3)

            ' This test is inclusive, unlike the strict x test, with the same 0.0001 slack. The
            ' example's y = 1 lies in 0..2, so it returns True with crossing point (1,1).
            If CrossY >= overlap0 AndAlso CrossY <= overlap1 Then
                Return True
            ElseIf CrossY + 0.0001 >= overlap0 AndAlso CrossY <= overlap1 + 0.0001 Then
                AddDebugCommentToLogFile("INFO: Slight fudge for resolving simple twist")
                Return True
            Else
                Return False
            End If

        End If

    End Function

    'For now I will assume that the other array is set up in counterclockwise order
    Function Area2DPoly(ByVal my2DPoly As clsFlatPolygon, Optional ByVal RunTot As Single = -1) As Single

        ' Returns the area of a 2D polygon. A fresh copy is built in counterclockwise order
        ' because PlanAreaComplexShape drops vertices from its argument, and this leaves the
        ' caller's polygon untouched.
        Dim ix As Long
        Dim lastVert As Integer
        Dim myFore() As Single
        Dim thisCoord() As Single
        Dim myAft() As Single
        Dim thisHeading As Single

        Dim myFlatPolygon As clsFlatPolygon
        Dim myArea As Single

        lastVert = CInt(my2DPoly.NumVerts - 1)

        ' RunTot = -1 asks for the turning sum to be computed here. Any other value is taken as an
        ' already-known turning sum, and the scan is skipped.
        If RunTot = -1 Then
            'run through the array, figuring out whether or not it is CW or CCW
            RunTot = 0

            ReDim myFore(1)
            ReDim thisCoord(1)
            ReDim myAft(1)

            For ix = 0 To lastVert

                'extract coords
                thisCoord = my2DPoly.GetPoint(ix)

                'figure out whether or not to hold onto this one for later
                If ix = 0 Then
                    myFore = my2DPoly.GetPoint(lastVert)
                Else
                    myFore = my2DPoly.GetPoint(ix - 1)
                End If

                'figure out the coords of this and the next coordinate
                If ix = lastVert Then
                    myAft = my2DPoly.GetPoint(0)
                Else
                    myAft = my2DPoly.GetPoint(ix + 1)
                End If

                'figure the turn the bot will make on this corner
                thisHeading = GetLineHeading(thisCoord, myAft) - GetLineHeading(myFore, thisCoord)
                ' If modMain.ErrorState is set after the heading calls (for example, by coincident
                ' vertices), the area is returned as 0. Otherwise the turn is folded into (-180,
                ' 180] so that each corner contributes its smallest turn.
                If modMain.ErrorState Then
                    Area2DPoly = 0
                    Exit Function
                ElseIf thisHeading > 180 Then
                    thisHeading = thisHeading - 360
                ElseIf thisHeading < -180 Then
                    thisHeading = thisHeading + 360
                End If

                'continue tallying the turn
                RunTot = RunTot + thisHeading

            Next ix
        End If

        'create a new polygon
        myFlatPolygon = New clsFlatPolygon

        ' Example: square (0,0), (1,0), (1,1), (0,1). The headings are 90, 0, 270, 180, and each
        ' corner turns −90, for a total of −360, so the original order is kept. A clockwise square
        ' totals +360 and is reversed. A total of exactly 0 keeps the order.
        If RunTot > 0 Then

            'create a new polygon and add the coords in CCW order
            For ix = 0 To lastVert
                ' Vertices are read from last to first, so a positive (clockwise) loop becomes
                ' counterclockwise.
                myFlatPolygon.AddCoord(my2DPoly(lastVert - ix), my2DPoly.Y(lastVert - ix))
            Next ix

        Else

            'create a new polygon and add the coords in CCW order
            For ix = 0 To lastVert
                myFlatPolygon.AddCoord(my2DPoly(ix), my2DPoly.Y(ix))
            Next ix

        End If

        'make sure that there aren't any parallel lines with one length very small
        If myFlatPolygon.AllowCoLocation Then
            ' Magnetise and Iron are applied with tolerance 0.0001, and only when the new
            ' polygon's AllowCoLocation flag is set.
            myFlatPolygon.Magnetise(0.0001)
            myFlatPolygon.Iron(0.0001)
        End If

        'locate the planar area of this sucker
        myArea = PlanAreaComplexShape(myFlatPolygon)

        'all done
        Area2DPoly = myArea

    End Function

    '(Assume that the complex shape has already been cleansed of all co-located points, double-back segments and vertex contacts)
    Function PlanAreaComplexShape(ByVal my2DPoly As clsFlatPolygon) As Single

        ' Ear clipping: while more than three vertices remain, find an ear, add the triangle it
        ' forms with its two neighbours, and drop it. The last three vertices give the final
        ' triangle. The polygon passed in is consumed.
        Dim earNum As Long
        Dim foundEar As Boolean
        Dim foreCoord() As Single
        Dim thisCoord() As Single
        Dim aftCoord() As Single
        Dim aftNum As Long
        Dim myArea As Single

        ReDim foreCoord(1)
        ReDim thisCoord(1)
        ReDim aftCoord(1)

        myArea = 0

        'smart example of removal of ears
        Do While my2DPoly.NumVerts > 3

            ' The first search uses the polygon's own AllowCoLocation setting for whether vertices
            ' lying on a candidate triangle's edge block it.
            aftNum = my2DPoly.NumVerts - 1
            For earNum = 0 To aftNum

                'determine if this vertex on the polygon is an 'ear'
                foundEar = IsPolygonEar(my2DPoly, earNum, my2DPoly.AllowCoLocation)
                If foundEar Then Exit For

            Next

            ' When no ear is found, redundant vertices are purged at 0.001 and the search is
            ' repeated. This second search always lets vertices touching an edge count as outside.
            If Not foundEar Then
                my2DPoly.PurgeRedundant(0.001)
                aftNum = my2DPoly.NumVerts - 1
                ' Fewer than three vertices left means nothing more can be clipped, so the area
                ' gathered so far is returned. That area must be positive, or ErrorAndExit is
                ' called.
                If aftNum < 2 Then
                    If myArea <= 0 Then
                        ErrorAndExit("A negative area was calculated for a polygon.")
                    End If
                    PlanAreaComplexShape = myArea
                    Exit Function
                End If
                ' After the Exit For, earNum holds the index of the ear found; if no ear is found,
                ' the error branch below handles it.
                For earNum = 0 To aftNum
                    foundEar = IsPolygonEar(my2DPoly, earNum, True)
                    If foundEar Then Exit For
                Next
                If Not foundEar Then
                    ErrorAndExit("Unable to analyse polygon.")
                    PlanAreaComplexShape = 0
                    Exit Function
                End If
            End If

            'accumulate, then drop the ear
            thisCoord(0) = my2DPoly(earNum)
            thisCoord(1) = my2DPoly.Y(earNum)

            ' The neighbours wrap around using aftNum, the last index at the time of the search.
            If earNum = 0 Then
                foreCoord(0) = my2DPoly(aftNum)
                foreCoord(1) = my2DPoly.Y(aftNum)
            Else
                foreCoord(0) = my2DPoly(earNum - 1)
                foreCoord(1) = my2DPoly.Y(earNum - 1)
            End If

            If earNum = aftNum Then
                aftCoord(0) = my2DPoly(0)
                aftCoord(1) = my2DPoly.Y(0)
            Else
                aftCoord(0) = my2DPoly(earNum + 1)
                aftCoord(1) = my2DPoly.Y(earNum + 1)
            End If

            'add the area bit and drop the vertex
            myArea = myArea + TriangleAreaFromCoords(foreCoord, thisCoord, aftCoord)
            my2DPoly.DropCoord(earNum)
            ' Dropping an ear can leave neighbours coincident or in line, so the polygon is purged
            ' before the next search; the exact-zero purge first is logged only when
            ' AllowCoLocation is set.
            If my2DPoly.AllowCoLocation AndAlso my2DPoly.PurgeRedundant(0) Then DBGMSG("Purge redundant vertex from complex shape")
            my2DPoly.PurgeRedundant(0.001)

        Loop

        'tally up the last triangle
        If my2DPoly.NumVerts = 3 Then

            foreCoord(0) = my2DPoly(0)
            foreCoord(1) = my2DPoly.Y(0)
            thisCoord(0) = my2DPoly(1)
            thisCoord(1) = my2DPoly.Y(1)
            aftCoord(0) = my2DPoly(2)
            aftCoord(1) = my2DPoly.Y(2)

            myArea = myArea + TriangleAreaFromCoords(foreCoord, thisCoord, aftCoord)

        End If

        ' With only non-negative contributions, this fires only when the total is exactly zero, as
        ' with a polygon that starts with fewer than three vertices or whose triangles all have
        ' zero area.
        If myArea <= 0 Then
            ErrorAndExit("A negative area was calculated for a polygon.")
        End If

        PlanAreaComplexShape = myArea

    End Function

    'If no small twists are encountered, then nothing is returned in "SmallRK"
    Function DisentangleVH(ByRef myVH As clsSGVertexHolder, ByVal jumpOut As Boolean) As Boolean

        ' Repeatedly removes small and big self-crossings from the vertex holder, then checks that
        ' the remaining loop turns through ±360 degrees. Returns True on success or when fewer
        ' than three vertices remain.
        Dim allClean As Boolean
        Dim numVerts As Integer
        Dim theseHeads As Single
        Dim forCoords() As Single
        Dim thisCoord() As Single
        Dim aftCoords() As Single
        Dim thisHeading As Single

        ' The 2D polygon is built only if it is empty. A build that returns Nothing is reported
        ' differently, depending on whether AllPointsCoPlanar holds.
        If myVH.TwoDPoly.NumVerts < 1 Then
            Dim myFlatPoly As clsFlatPolygon
            myFlatPoly = TwoDPolyFromVH(myVH)
            myVH.TwoDPoly = myFlatPoly
            If myFlatPoly Is Nothing Then
                If Not AllPointsCoPlanar(myVH) Then
                    DBGMSG("Not all points are coplanar for VH.")
                    Return False
                End If
                ErrorAndExit("Failed to interpret TBD room geometry.")
                Return False
            End If
        End If

        allClean = True

        ' Despite its name, allClean is True when the last pass changed the vertices, so the loop
        ' runs again; it ends after a pass in which neither cut finder returns a result.
        Do While allClean

            allClean = False

            'create a 2D polygon
            myVH.TwoDPoly = TwoDPolyFromVH(myVH)

            ' The 2D polygon is rebuilt at the top of each pass because the previous pass
            ' relocated and dropped 3D vertices.
            numVerts = CInt(myVH.TwoDPoly.NumVerts - 1)

            'see if there is a small twist
            Dim SmallRK As SimpleTwistCuts
            SmallRK = CutOffSimpleTwists(myVH.TwoDPoly, numVerts)
            If Not SmallRK Is Nothing Then

                'fix the small twist
                numVerts = CInt(numVerts - (SmallRK.KitSize + 1))
                DBGMSG("Had to untangle a surface to get the area")
                ' For each small-twist cut, the vertex just before the reported index is moved
                ' using RepDist, and the vertex at the index is dropped; the holder is then purged
                ' with tolerances 0.0001 and 0.01.
                For ix As Long = 0 To SmallRK.KitSize
                    myVH.RelocateVertex(SmallRK(ix) - 1, SmallRK.RepDist(ix))
                    myVH.DropVertex(SmallRK(ix), False)
                Next ix
                myVH.PurgeRedundant(False, 0.0001, 0.01)

                allClean = True

            Else
                'so far so good, see if there is a large twist
                Dim BigRK As clsBigTwistCuts
                BigRK = CutOffBigTwists(myVH.TwoDPoly, numVerts)
                If Not BigRK Is Nothing Then

                    AddDebugCommentToLogFile("INFO: Big twist.")

                    With BigRK

                        ' For each big-twist cut, the vertex at the reported index is moved, then
                        ' the vertex after it is dropped SevIndex(ix) + 1 times, removing that
                        ' many following vertices as the list closes up.
                        For ix As Long = 0 To .KitSize

                            myVH.RelocateVertex(BigRK(ix), .RepDist(ix))

                            For iy As Long = 0 To .SevIndex(ix)
                                myVH.DropVertex(BigRK(ix) + 1, True)
                            Next iy

                        Next ix

                        myVH.PurgeRedundant(False, 0.0001, 0.01)

                        allClean = True

                    End With
                End If
            End If
        Loop

        'create a 2D polygon
        myVH.TwoDPoly = TwoDPolyFromVH(myVH)

        ' With fewer than three vertices, there is no loop whose turning could be checked.
        If myVH.NumVerts < 3 Then Return True

        'see if the polygon goes clockwise or counterclockwise
        theseHeads = 0
        ReDim forCoords(1)
        ReDim thisCoord(1)
        ReDim aftCoords(1)

        numVerts = CInt(myVH.TwoDPoly.NumVerts - 1)

        ' Same turning sum as in Area2DPoly, but without the ErrorState check.
        For ix As Long = 0 To numVerts

            'extract coords
            thisCoord = myVH.TwoDPoly.GetPoint(ix)

            'figure out whether or not to hold onto this one for later
            If ix = 0 Then
                forCoords = myVH.TwoDPoly.GetPoint(numVerts)
            Else
                forCoords = myVH.TwoDPoly.GetPoint(ix - 1)
            End If

            'figure out the coords of this and the next coordinate
            If ix = numVerts Then
                aftCoords = myVH.TwoDPoly.GetPoint(0)
            Else
                aftCoords = myVH.TwoDPoly.GetPoint(ix + 1)
            End If

            'figure the turn the bot will make on this corner
            thisHeading = GetLineHeading(thisCoord, aftCoords) - GetLineHeading(forCoords, thisCoord)
            If thisHeading > 180 Then
                thisHeading = thisHeading - 360
            ElseIf thisHeading < -180 Then
                thisHeading = thisHeading + 360
            End If

            'continue tallying the turn
            theseHeads = theseHeads + thisHeading

        Next

        ' A simple loop in either direction sums to within 0.1 of +360 or −360. A bow-tie such as
        ' (0,0), (1,1), (1,0), (0,1) turns 135, 135, −135, −135 and sums to 0, so it fails both
        ' tests.
        If theseHeads > 0 Then
            If IsWithin(0.1, theseHeads, 360) Then Return True
            If AllPointsCoPlanar(myVH) Then
                ' With jumpOut, the failure is only logged through DBGIMPORTANT instead of
                ' ErrorAndExit; either way, False is returned.
                If jumpOut Then
                    DBGIMPORTANT("Unable to analyse polygon, jumping out!")
                Else
                    ErrorAndExit("Unable to analyse polygon.")
                End If
                Return False
            End If
            ErrorAndExit("Surface coordinates are not coplanar.")
            Return False
        Else
            If IsWithin(0.1, theseHeads, -360) Then Return True
            If AllPointsCoPlanar(myVH) Then
                If jumpOut Then
                    DBGIMPORTANT("Unable to analyse polygon, jumping out!")
                Else
                    ErrorAndExit("Unable to analyse polygon.")
                End If
                Return False
            End If
            ErrorAndExit("Surface coordinates are not coplanar.")
            Return False
        End If

    End Function

    'Differences in the x- and y-coords - value of y at x = 0
    Function LineEquationFromPoints(ByVal v1() As Single, ByVal v2() As Single) As Single()

        ' Result layout: (slope, y-intercept, 0) for a sloped line and (x, 0, 1) for a vertical
        ' one. Example: (0,0)-(1,2) gives (2, 0, 0).
        Dim DiffY As Single
        Dim DiffX As Single
        Dim myEq(2) As Single

        DiffY = v2(1) - v1(1)
        DiffX = v2(0) - v1(0)

        ' A zero x difference is caught before dividing, so a vertical line never produces an
        ' infinite slope.
        If DiffX = 0 Then
            myEq(2) = 1
            myEq(0) = v1(0)
            myEq(1) = 0
        Else
            myEq(2) = 0
            If DiffY = 0 Then
                myEq(0) = 0
            Else
                myEq(0) = DiffY / DiffX
            End If
            myEq(1) = v1(1) - myEq(0) * v1(0)
        End If

        'rather than a vertical line choose a point off scale
        If myEq(0) > 10000 OrElse myEq(0) < -10000 Then
            ' Slopes steeper than ±10000 are treated as vertical at v1's x. For example,
            ' (0,0)-(0.00001, 1) gives slope 100000 and becomes (0, 0, 1), which keeps the later
            ' intercept arithmetic away from huge values.
            myEq(2) = 1
            myEq(0) = v1(0)
            myEq(1) = 0
        End If

        Return myEq

    End Function

    'Returns the heading from one point to another
    Function GetLineHeading(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single) As Single
        ' Packs the four scalars into two-element arrays and calls the array overload.
        Dim Point1() As Single
        Dim Point2() As Single
        ReDim Point1(1)
        ReDim Point2(1)
        Point1(0) = X1
        Point1(1) = Y1
        Point2(0) = X2
        Point2(1) = Y2
        GetLineHeading = GetLineHeading(Point1, Point2)
    End Function

    'Returns the heading from one point to another
    Function GetLineHeading(ByVal Point1() As Single, ByVal Point2() As Single) As Single

        ' Headings are compass-style degrees in [0, 360), with 0 toward +y, 90 toward +x, 180
        ' toward −y and 270 toward −x.
        Dim XDiff As Single
        Dim YDiff As Single

        XDiff = Point2(0) - Point1(0)
        YDiff = Point2(1) - Point1(1)

        Dim myDegs As Single

        If XDiff = 0 Then
            If YDiff > 0 Then
                GetLineHeading = 0
            ElseIf YDiff < 0 Then
                GetLineHeading = 180
            Else
                ' Coincident points have no heading. ErrorAndExit is called, and −1 is returned,
                ' which callers' turn arithmetic does not otherwise check for.
                ErrorAndExit("Polygon has two vertices at the same location.")
                GetLineHeading = -1
            End If
        ElseIf YDiff = 0 Then
            If XDiff > 0 Then
                GetLineHeading = 90
            Else
                GetLineHeading = 270
            End If
        Else
            ' Each quadrant adds a base angle to an arctangent of positive differences. For
            ' example, (0,0)→(1,−1) has XDiff > 0 and YDiff < 0, giving π/2 + atan(1) = 3π/4, or
            ' 135 degrees.
            If XDiff > 0 AndAlso YDiff > 0 Then
                myDegs = CSng(Math.Atan(CDbl(XDiff / YDiff)))
            ElseIf XDiff > 0 AndAlso YDiff < 0 Then
                YDiff = -YDiff
                myDegs = CSng(Math.PI / 2 + Math.Atan(CDbl(YDiff / XDiff)))
            ElseIf XDiff < 0 AndAlso YDiff < 0 Then
                YDiff = -YDiff
                XDiff = -XDiff
                myDegs = CSng(Math.PI + Math.Atan(CDbl(XDiff / YDiff)))
            ElseIf XDiff < 0 AndAlso YDiff > 0 Then
                XDiff = -XDiff
                myDegs = CSng(3 * Math.PI / 2 + Math.Atan(CDbl(YDiff / XDiff)))
            End If
            myDegs = CSng(CDbl(myDegs) * (180 / Math.PI))
            GetLineHeading = myDegs
        End If

    End Function

    'A point constitutes an "ear" if the point lies within the interior angle of a polygon, OR, if its direct neighbour vertices form an angle which does not intersect the polygon's edges.
    Function IsPolygonEar(ByVal my2DPoly As clsFlatPolygon, ByVal myVertNo As Long, ByVal allowContact As Boolean) As Boolean

        ' Tests whether the vertex and its two neighbours form a triangle that can be cut off a
        ' counterclockwise polygon. The turn must be a left turn, and no other vertex may lie
        ' inside the triangle.
        Dim i0 As Long
        Dim i2 As Long
        Dim i3 As Long
        Dim secondHead As Single
        Dim TestNum1 As Long
        Dim TestNum2 As Long
        Dim TestNum3 As Long
        Dim myPoint1(1) As Single
        Dim myPoint2(1) As Single
        Dim myPoint3(1) As Single
        Dim LastVert As Long
        Dim LineEq12() As Single
        Dim LineEq23() As Single
        Dim LineEq31() As Single
        Dim incl12 As Long
        Dim incl23 As Long
        Dim incl31 As Long
        Dim ix As Long
        Dim allClear As Boolean

        ' The neighbours wrap at both ends, as in the other loop walks.
        LastVert = my2DPoly.NumVerts - 1
        If myVertNo = 0 Then
            myPoint1(0) = my2DPoly(LastVert)
            myPoint1(1) = my2DPoly.Y(LastVert)
        Else
            myPoint1(0) = my2DPoly(myVertNo - 1)
            myPoint1(1) = my2DPoly.Y(myVertNo - 1)
        End If
        myPoint2(0) = my2DPoly(myVertNo)
        myPoint2(1) = my2DPoly.Y(myVertNo)
        If myVertNo = LastVert Then
            myPoint3(0) = my2DPoly(0)
            myPoint3(1) = my2DPoly.Y(0)
        Else
            myPoint3(0) = my2DPoly(myVertNo + 1)
            myPoint3(1) = my2DPoly.Y(myVertNo + 1)
        End If

        'measure the angle between the other adjacent vertices
        secondHead = GetLineHeading(myPoint2, myPoint3) - GetLineHeading(myPoint1, myPoint2)
        If secondHead > 180 Then
            secondHead = secondHead - 360
        ElseIf secondHead < -180 Then
            secondHead = secondHead + 360
        End If

        ' A turn of exactly 0 or ±180 means the three points are in line or double back. Such a
        ' vertex is accepted as an ear so that it gets removed (its triangle has zero area). A
        ' positive turn is a right turn, i.e. a reflex corner in counterclockwise order, so it is
        ' rejected.
        If secondHead = -180 OrElse secondHead = 0 OrElse secondHead = 180 Then
            Return True
        ElseIf secondHead > 0 Then
            Return False
        End If

        ' For each edge of the candidate triangle, the side of that edge's line on which the
        ' opposite corner lies marks the triangle's inside. Codes from CompareCoordToLine are 1
        ' and 3 for the two sides and 2 for on the line.
        LineEq12 = LineEquationFromPoints(myPoint1, myPoint2)
        LineEq23 = LineEquationFromPoints(myPoint2, myPoint3)
        LineEq31 = LineEquationFromPoints(myPoint3, myPoint1)
        incl12 = CompareCoordToLine(LineEq12, myPoint3(0), myPoint3(1))
        incl23 = CompareCoordToLine(LineEq23, myPoint1(0), myPoint1(1))
        incl31 = CompareCoordToLine(LineEq31, myPoint2(0), myPoint2(1))
        ' The candidate and its two neighbours are excluded from the containment test, with
        ' indices wrapping at 0 and LastVert.
        If myVertNo = 0 Then
            TestNum1 = LastVert
            TestNum2 = 0
            TestNum3 = 1
        ElseIf myVertNo = LastVert Then
            TestNum1 = LastVert - 1
            TestNum2 = LastVert
            TestNum3 = 0
        Else
            TestNum1 = myVertNo - 1
            TestNum2 = myVertNo
            TestNum3 = myVertNo + 1
        End If

        ' A vertex is outside the triangle if it sits on the other side of any edge line. Lying
        ' exactly on a line (code 2) counts as outside only when allowContact is set. The first
        ' vertex found inside makes the candidate not an ear.
        For ix = 0 To LastVert
            If ix <> TestNum1 AndAlso ix <> TestNum2 AndAlso ix <> TestNum3 Then
                i0 = CompareCoordToLine(LineEq12, my2DPoly(ix), my2DPoly.Y(ix))
                i2 = CompareCoordToLine(LineEq23, my2DPoly(ix), my2DPoly.Y(ix))
                i3 = CompareCoordToLine(LineEq31, my2DPoly(ix), my2DPoly.Y(ix))
                allClear = False
                If i0 <> incl12 Then
                    If i0 <> 2 OrElse allowContact Then
                        allClear = True
                        GoTo rThis
                    End If
                End If
                If i2 <> incl23 Then
                    If i2 <> 2 OrElse allowContact Then
                        allClear = True
                        GoTo rThis
                    End If
                End If
                If i3 <> incl31 Then
                    If i3 <> 2 OrElse allowContact Then
                        allClear = True
                    End If
                End If
rThis:
                If allClear = False Then Return False
            End If
        Next

        Return True

    End Function

    'Returns the area of the triangle defined by the three coords
    Function TriangleAreaFromCoords(ByVal c1() As Single, ByVal c2() As Single, ByVal c3() As Single) As Single

        ' Shoelace formula for a triangle. Example: (0,0), (1,0), (0,1) gives 0.5·(0 + 1 + 0) =
        ' 0.5.
        Dim myArea As Single
        Dim x1 As Single
        Dim x2 As Single
        Dim x3 As Single

        x1 = c1(0) * (c2(1) - c3(1))
        x2 = c2(0) * (c3(1) - c1(1))
        x3 = c3(0) * (c1(1) - c2(1))

        myArea = CSng(0.5 * (x1 + x2 + x3))
        ' The sign of the shoelace sum depends on the vertex order, so its magnitude is returned.
        If -myArea > myArea Then
            Return -myArea
        Else
            Return myArea
        End If

    End Function

    ''' <summary>
    ''' Purges at 0.001 and runs the simple-twist and big-twist finders on the 2D polygon, purging
    ''' again after each finder that returns a result; only the result's presence is used here.
    ''' </summary>
    Sub CornerPrep(ByRef my2DPoly As clsFlatPolygon)

        'miscellaneous helper subs to figure out if there is an awkward corner which must be cut off
        'first make sure that there aren't any funny-shaped bits which need to be cut off
        my2DPoly.PurgeRedundant(0.001)

        Dim SmallRK As SimpleTwistCuts
        SmallRK = CutOffSimpleTwists(my2DPoly, my2DPoly.NumVerts - 1)
        If Not SmallRK Is Nothing Then
            DBGMSG("Small twist within a big twist")
            my2DPoly.PurgeRedundant(0.001)
        End If

        Dim BigRK As clsBigTwistCuts
        BigRK = CutOffBigTwists(my2DPoly, my2DPoly.NumVerts - 1)
        If Not BigRK Is Nothing Then
            DBGMSG("Big twist within a big twist")
            my2DPoly.PurgeRedundant(0.001)
        End If

    End Sub

    ''' <summary>
    ''' Classifies a point against a line equation from LineEquationFromPoints. It returns 2 on the
    ''' line, 1 when the point is left of a vertical line or below a sloped one, and 3 otherwise.
    ''' Equality is exact, with no tolerance. Example: for y = x, the point (1,0) gives 1.
    ''' </summary>
    Function CompareCoordToLine(ByVal myEq() As Single, ByVal myX As Single, ByVal myY As Single) As Long

        If myEq(2) = 1 Then
            If myX = myEq(0) Then
                Return 2
            ElseIf myX < myEq(0) Then
                Return 1
            Else
                Return 3
            End If
        ElseIf myEq(0) * myX + myEq(1) = myY Then
            Return 2
        ElseIf myEq(0) * myX + myEq(1) > myY Then
            Return 1
        Else
            Return 3
        End If

    End Function

    'Checks to see if these two points are within the given tolerance
    Function PointsWithin2D(ByVal Point1() As Single, ByVal Point2() As Single, ByVal tolerance As Single) As Boolean

        ' The test is per axis, so the accepted region is a square of half-width tolerance around
        ' Point1, not a circle.
        If IsWithin(tolerance, Point1(0), Point2(0)) AndAlso IsWithin(tolerance, Point1(1), Point2(1)) Then
            Return True
        Else
            Return False
        End If

    End Function

    'Returns the three coefficients of the plane defined by ax+by+cz+d=0 and the d value.
    'Typically called right after a polygon has the LoadFromThirteen method called for it.
    Sub PlaneEqFromVH(ByVal myVH As clsSGVertexHolder, ByRef a As Single, ByRef b As Single, ByRef c As Single, ByRef D As Single)

        ' Uses the same three-vertex choice around TipLargestTriangle as JustAngles; (a, b, c) is
        ' the unnormalised normal, and D places the plane through the first of the three points.
        Dim mainVert As Long
        Dim foreVert As Long
        Dim aftVert As Long

        'establish a base vertex
        mainVert = myVH.TipLargestTriangle
        foreVert = mainVert - 1
        If foreVert < 0 Then
            foreVert = myVH.NumVerts - 1
        End If
        aftVert = mainVert + 1
        If aftVert = myVH.NumVerts Then
            aftVert = 0
        End If

        'adapting from Gems Vol III
        'pg 240
        Dim X1 As Single
        Dim X2 As Single
        Dim X3 As Single
        Dim Y1 As Single
        Dim Y2 As Single
        Dim Y3 As Single
        Dim Z1 As Single
        Dim Z2 As Single
        Dim Z3 As Single

        X1 = myVH(foreVert, 0)
        X2 = myVH(mainVert, 0)
        X3 = myVH(aftVert, 0)
        Y1 = myVH(foreVert, 1)
        Y2 = myVH(mainVert, 1)
        Y3 = myVH(aftVert, 1)
        Z1 = myVH(foreVert, 2)
        Z2 = myVH(mainVert, 2)
        Z3 = myVH(aftVert, 2)

        ' Worked example: vertices (0,0,0), (1,0,0), (0,1,0) give a = 0, b = 0, c = 1 and D = 0,
        ' i.e. the plane z = 0.
        a = Y2 * Z3 + Y1 * Z2 + Z1 * Y3 - Z1 * Y2 - Y1 * Z3 - Z2 * Y3

        b = X1 * Z3 + Z2 * X3 + Z1 * X2 - Z1 * X3 - X2 * Z3 - X1 * Z2

        c = X1 * Y2 + Y1 * X3 + X2 * Y3 - Y2 * X3 - Y1 * X2 - X1 * Y3
        D = -a * X1 - b * Y1 - c * Z1

    End Sub

    ''' <summary>
    ''' The normal comes from the surface's UnitVector. D is the negative of the average of a·x +
    ''' b·y + c·z over all vertices, which fits the plane to every vertex rather than to three.
    ''' </summary>
    Sub ApproxPlaneEqFromSurf(ByVal mySurf As clsSGSurface, ByRef a As Single, ByRef b As Single, ByRef c As Single, ByRef D As Single)

        a = mySurf.UnitVector(0)
        b = mySurf.UnitVector(1)
        c = mySurf.UnitVector(2)

        Dim d1 As Single

        For ix As Integer = 0 To CInt(mySurf.VH.NumVerts - 1)
            d1 = d1 - (a * mySurf.VH(ix, 0) + b * mySurf.VH(ix, 1) + c * mySurf.VH(ix, 2))
        Next ix
        ' Example: unit vector (0,0,1) with every vertex at z = 3 gives D = −3, i.e. the plane z −
        ' 3 = 0.
        D = d1 / mySurf.VH.NumVerts

    End Sub

    ''' <summary>
    ''' Returns True when another vertical wall, facing the same way and nearly in the same plane,
    ''' reaches at least as high as mySurf and starts no higher than mySurf's top plus
    ''' VertTolerance.
    ''' </summary>
    Function WallAboveThisOne(ByVal myDwel As clsSGDwelling, ByVal mySurf As clsSGSurface, ByVal VertTolerance As Single) As Boolean

        Dim X1 As Single
        Dim Y1 As Single
        Dim Z1 As Single
        Dim NewZ1 As Single
        Dim NewZ2 As Single
        Dim VecLength As Single
        Dim numWalls As Long
        Dim ix As Long
        Dim anotherSurf As clsSGSurface
        Dim anotherZ1 As Single
        Dim anotherZ2 As Single
        Dim anotherZ3 As Single

        'see if all the other surfaces go straight up
        numWalls = myDwel.NumSurfaces
        ix = 0

        ' A candidate is skipped if it is mySurf itself, is marked Ignore, has an inclination
        ' other than exactly 90, or differs in orientation by more than 0.1 according to
        ' AngleDifference.
        Do While ix < numWalls

            'extract a wall
            anotherSurf = myDwel(CInt(ix))

            'see if they are the same thing
            If anotherSurf Is mySurf Then
                GoTo LoopLoop
            ElseIf anotherSurf.Ignore Then
                GoTo LoopLoop
            ElseIf anotherSurf.Inclination <> 90 Then
                GoTo LoopLoop
            ElseIf Not IsWithin(0.1, AngleDifference(mySurf.Orientation, anotherSurf.Orientation), 0) Then
                GoTo LoopLoop
            End If

            ' X1, Y1 and Z1 are reused to hold each plane's normal. Dividing D by the normal's
            ' Hypot length scales both planes' offsets to a common measure, and they must agree
            ' within 0.3.
            PlaneEqFromVH(mySurf.VH, X1, Y1, Z1, NewZ1)
            VecLength = Hypot(X1, Y1, Z1)
            NewZ1 = NewZ1 / VecLength
            PlaneEqFromVH(anotherSurf.VH, X1, Y1, Z1, NewZ2)
            VecLength = Hypot(X1, Y1, Z1)
            NewZ2 = NewZ2 / VecLength

            'if the unit vector from one is not similar to the other, then do not bother going any further with locating the neighbour
            If IsWithin(0.3, NewZ1, NewZ2) = False Then GoTo LoopLoop

            'see if the next surface is more than the tilt of these two above the height of the surface in question
            'find the heights of both surfaces
            anotherZ1 = anotherSurf.VH.MaxZ
            anotherZ2 = mySurf.VH.MaxZ

            ' Example with VertTolerance 0.01: mySurf spans z 0..3. Another wall spanning 3..6
            ' passes, because 6 ≥ 3 and 3 − 0.01 ≤ 3. A wall spanning 4..6 fails, because 3.99 >
            ' 3.
            If anotherZ1 < anotherZ2 Then GoTo LoopLoop

            'calc the mininum z height of the other surface
            anotherZ3 = anotherSurf.VH.MinZ

            'see if the minimum of the other surface is at least the same height as the maximum height of the surface in question
            If anotherZ3 - VertTolerance <= mySurf.VH.MaxZ Then
                Return True
            End If

LoopLoop:
            ix = ix + 1
        Loop

        Return False

    End Function

    ''' <summary>
    ''' Builds a unit vector from an orientation measured from +y toward +x (the GetLineHeading
    ''' convention) and an inclination from +z. Element 0 is x, element 1 is y and element 2 is z.
    ''' </summary>
    Function UnitVectorFromDegAngles(ByVal Orient As Single, ByVal Inclin As Single) As Single()

        Dim NewVector(2) As Single
        Dim myRad As Single

        Inclin = RadFromDeg(Inclin + 90)
        Orient = RadFromDeg(Orient)

        ' Offsetting the inclination by 90 degrees makes sin give cos(inclination) for z and −cos
        ' give sin(inclination) for the horizontal length. For example, Orient 90 and Inclin 90
        ' give about (1, 0, 0), and Inclin 0 gives (0, 0, 1).
        myRad = CSng(-Math.Cos(CDbl(Inclin)))
        NewVector(2) = CSng(Math.Sin(CDbl(Inclin)))
        NewVector(1) = CSng(myRad * Math.Cos(CDbl(Orient)))
        NewVector(0) = CSng(myRad * Math.Sin(CDbl(Orient)))

        Return NewVector

    End Function

End Module
