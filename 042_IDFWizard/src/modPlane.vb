' Works out the orientation and area of a 3D polygon held in a clsIDFVertexHolder, and supplies
' the 2D geometry helpers that calculation relies on. AnglesAndArea takes a surface normal from
' the vertex named by TipLargestTriangle and its two neighbours, turns it into an azimuth and a
' tilt, and hands the azimuth in radians to GetArea. GetArea lays the vertices flat through
' TwoDPolyFromVH, cuts out simple self-crossings, and checks that the heading turns total about
' plus or minus 360 degrees. It then passes the flat polygon to Area2DPoly, which orders the
' points so that IsPolygonEar sees convex corners as left turns and sums ear triangles in
' PlanAreaComplexShape. CutOffBigTwists and CornerPrep call each other to split a self-crossing
' polygon at a crossing and keep the loop of larger area. Several routines change the vertex
' holder or FlatPolygon they are given, so callers see flattened, cut or moved vertices
' afterwards.
Imports IDF_Wizard.modExtraClasses

Module modPlane

    ''' <summary>
    ''' Returns a three-element array: azimuth in degrees within 0 to 360, tilt in degrees, and the
    ''' area from GetArea. When GetArea gives -9999, the array returns early with element 2 set to
    ''' -9999 and both angles left at 0. jumpOut is only passed on to GetArea.
    ''' </summary>
    Public Function AnglesAndArea(ByVal PM As clsProjectManager, ByRef myVH As clsIDFVertexHolder, Optional ByVal jumpOut As Boolean = False) As Single()
        'This function returns the 3D Angles for useful for orienting the poly for calculating the area

        Dim CentreVert As Long
        Dim PreVert As Long
        Dim PostVert As Long

        Dim px As Single
        Dim py As Single
        Dim Pz As Single
        Dim Qx As Single
        Dim Qy As Single
        Dim Qz As Single
        Dim Rx As Single
        Dim Ry As Single
        Dim Rz As Single

        Dim myInts(0 To 2) As Single

        ' The normal comes from one corner: the vertex TipLargestTriangle names plus its
        ' neighbours, with -1 wrapping to the last vertex and NumVerts wrapping to 0, so with five
        ' vertices a tip of 0 uses vertices 4, 0 and 1.
        CentreVert = myVH.TipLargestTriangle
        PreVert = CentreVert - 1
        If PreVert < 0 Then PreVert = myVH.NumVerts - 1
        PostVert = CentreVert + 1
        If PostVert = myVH.NumVerts Then PostVert = 0

        px = myVH.Coord(PreVert, 0)
        Qx = myVH.Coord(CentreVert, 0)
        Rx = myVH.Coord(PostVert, 0)

        py = myVH.Coord(PreVert, 1)
        Qy = myVH.Coord(CentreVert, 1)
        Ry = myVH.Coord(PostVert, 1)

        Pz = myVH.Coord(PreVert, 2)
        Qz = myVH.Coord(CentreVert, 2)
        Rz = myVH.Coord(PostVert, 2)

        ' This is the determinant of the three position vectors, which is zero when the corner's
        ' plane passes through the origin; the vertices are then shifted by 1 along x, then y,
        ' then z until it is non-zero. The normal components below use only differences between
        ' vertices, so these shifts leave them unchanged.
        If (px * Qy * Rz + py * Qz * Rx + Pz * Qx * Ry - Pz * Qy * Rx - py * Qx * Rz - px * Qz * Ry) = 0 Then
            px += 1
            Qx += 1
            Rx += 1
            If (px * Qy * Rz + py * Qz * Rx + Pz * Qx * Ry - Pz * Qy * Rx - py * Qx * Rz - px * Qz * Ry) = 0 Then
                py += 1
                Qy += 1
                Ry += 1
                If (px * Qy * Rz + py * Qz * Rx + Pz * Qx * Ry - Pz * Qy * Rx - py * Qx * Rz - px * Qz * Ry) = 0 Then
                    Pz += 1
                    Qz += 1
                    Rz += 1
                End If
            End If
        End If

        ' Get angle from +y around z
        Dim Xq, Yq, Zq As Single
        Dim Azimuth As Single
        Dim Tilt As Single

        ' Yq, Xq and Zq are the x, y and z components of the cross product (Q - P) x (R - P), the
        ' normal of the corner's plane. For P=(0,0,0), Q=(1,0,0), R=(1,0,1) they come out as Yq=0,
        ' Xq=-1, Zq=0, a normal along -y.
        Yq = Qy * Rz + py * Qz + Pz * Ry - Pz * Qy - py * Rz - Qz * Ry

        Xq = px * Rz + Qz * Rx + Pz * Qx - Pz * Rx - Qx * Rz - px * Qz

        Zq = px * Qy + py * Rx + Qx * Ry - Qy * Rx - py * Qx - px * Ry

        ' Azimuth is the compass angle of the normal's horizontal part, measured from +y towards
        ' +x: Atan of x-component over y-component, plus pi when the y-component is negative. The
        ' example normal along -y takes the Yq = 0 branch and gives pi. A normal along +x makes Yq
        ' / Xq infinite in Single arithmetic, and Atan of that is pi/2.
        If Yq = 0 Then
            If Xq > 0 Then
                Azimuth = 0
            Else
                Azimuth = CSng(Math.PI)
            End If
        Else
            Azimuth = CSng(Math.Atan(Yq / Xq))
            If Xq < 0 Then
                Azimuth = CSng(Azimuth + Math.PI)
            End If
        End If

        ' Get angle from +z around x
        Tilt = Zq / Hypot(Yq, Xq, Zq)
        ' Tilt is the angle between the normal and +z: 0 when the normal points straight up, pi
        ' when straight down, pi/2 for a vertical wall such as the example above.
        Tilt = CSng(Math.Acos(Tilt))


        Dim Area As Single
        ' GetArea gets the azimuth in radians before it is wrapped, so here it lies between -pi/2
        ' and 3 pi/2.
        Area = GetArea(PM, myVH, Azimuth, jumpOut)
        ' -9999 is GetArea's marker for a polygon that TwoDPolyFromVH could not lay flat while
        ' jumpOut was set and whose points are not coplanar.
        If Area = -9999 Then
            myInts(2) = -9999
            Return myInts
        End If

        Dim Angle As Single
        Dim Tot As Single
        Dim PrevCoord(0 To 1) As Single
        Dim Coord(0 To 1) As Single
        Dim NextCoord(0 To 1) As Single


        ' For a surface within 0.01 radians of level, the tilt is replaced by one read from the
        ' winding of the whole outline in plan, using x and y only, rather than from the single
        ' corner.
        If IsWithin(0.01, Tilt, 0) _
            OrElse IsWithin(0.01, Tilt, CSng(Math.PI)) _
            Then
            Tot = 0
            Dim LastV As Long
            LastV = myVH.NumVerts - 1
            For CentreVert = 0 To LastV
                Coord(0) = myVH.Coord(CentreVert, 0)
                Coord(1) = myVH.Coord(CentreVert, 1)
                If CentreVert = 0 Then
                    PrevCoord(0) = myVH.Coord(LastV, 0)
                    PrevCoord(1) = myVH.Coord(LastV, 1)
                Else
                    PrevCoord(0) = myVH.Coord(CentreVert - 1, 0)
                    PrevCoord(1) = myVH.Coord(CentreVert - 1, 1)
                End If
                If CentreVert = LastV Then
                    NextCoord(0) = myVH.Coord(0, 0)
                    NextCoord(1) = myVH.Coord(0, 1)
                Else
                    NextCoord(0) = myVH.Coord(CentreVert + 1, 0)
                    NextCoord(1) = myVH.Coord(CentreVert + 1, 1)
                End If
                ' The turning angle at each vertex is the change of compass heading from the
                ' incoming edge to the outgoing edge, wrapped into -180 to 180 degrees. A simple
                ' outline's turns add to +360 when it runs clockwise seen from above, and to -360
                ' when it runs anticlockwise.
                Angle = GetLineHeading(PM, Coord, NextCoord) - GetLineHeading(PM, PrevCoord, Coord)
                If Angle > 180 Then
                    Angle = Angle - 360
                ElseIf Angle < -180 Then
                    Angle = Angle + 360
                End If
                Tot = Tot + Angle
            Next CentreVert
            ' Example: (0,0),(0,1),(1,1),(1,0) has edge headings 0, 90, 180 and 270, so each turn
            ' is +90, the total is 360 and the tilt becomes pi, facing down; the reverse order
            ' totals -360 and faces up. Any other total goes to ErrorAndExit, with the message
            ' chosen by AllPointsCoPlanar.
            If IsWithin(0.1, Tot, 360) Then
                Tilt = CSng(Math.PI)
                GoTo hourGlass1
            ElseIf IsWithin(0.1, Tot, -360) Then
                Tilt = 0
                GoTo hourGlass1
            Else
                If Not allPointsCoPlanar(myVH) Then
                    ErrorAndExit(PM, FmtStr("FMT_SurfaceCoordinatesNotCoPlanar", myVH.ReportedName), "0147")
                    GoTo hourGlass1
                Else
                    ErrorAndExit(PM, FmtStr("STR_UnableToAnalysePolygon"), "0070")
                    GoTo hourGlass1
                End If
            End If
        End If
        GoTo hourGlass1


' These two labels wrap the azimuth into 0 to 2 pi. hourGlass1 tests the range and jumps back to
' hourGlass0, which adds or subtracts 2 pi, until the value fits; for example -pi/2 becomes 3
' pi/2.
hourGlass0:
        If Azimuth < 0 Then
            Azimuth = CSng(Azimuth + 2 * Math.PI)
        Else
            Azimuth = CSng(Azimuth - 2 * Math.PI)
        End If
hourGlass1:
        If Azimuth < 0 OrElse Azimuth > 2 * Math.PI Then
            GoTo hourGlass0
        End If

        ' So -pi/2 is returned as 270 degrees; the tilt needs no wrapping because Acos already
        ' gives 0 to pi.
        Azimuth = CSng(Azimuth * (180 / Math.PI))
        Tilt = CSng(Tilt * (180 / Math.PI))


        myInts(0) = Azimuth
        myInts(1) = Tilt
        myInts(2) = Area
        AnglesAndArea = myInts
    End Function

    ''' <summary>
    ''' Uses the same corner normal, determinant shifts and angle formulas as AnglesAndArea, but
    ''' returns only the azimuth and tilt in degrees. There is no area, no winding check for level
    ''' surfaces and no wrapping, so the azimuth can come back between -90 and 270 degrees, and a
    ''' level surface's tilt rests on the one corner alone.
    ''' </summary>
    Function JustAngles(ByRef myVH As clsIDFVertexHolder) As Single()
        'This function returns the 3D Angles for useful for orienting the poly for calculating the area

        Dim myInts(0 To 1) As Single

        Dim CentreVert As Long
        Dim PreVert As Long
        Dim PostVert As Long

        Dim px As Single
        Dim py As Single
        Dim Pz As Single
        Dim Qx As Single
        Dim Qy As Single
        Dim Qz As Single
        Dim Rx As Single
        Dim Ry As Single
        Dim Rz As Single
        Dim Xq As Single
        Dim Yq As Single
        Dim Zq As Single


        CentreVert = myVH.TipLargestTriangle
        PreVert = CentreVert - 1
        If PreVert < 0 Then PreVert = myVH.NumVerts - 1
        PostVert = CentreVert + 1
        If PostVert = myVH.NumVerts Then PostVert = 0

        px = myVH.Coord(PreVert, 0)
        Qx = myVH.Coord(CentreVert, 0)
        Rx = myVH.Coord(PostVert, 0)

        py = myVH.Coord(PreVert, 1)
        Qy = myVH.Coord(CentreVert, 1)
        Ry = myVH.Coord(PostVert, 1)

        Pz = myVH.Coord(PreVert, 2)
        Qz = myVH.Coord(CentreVert, 2)
        Rz = myVH.Coord(PostVert, 2)


        If (px * Qy * Rz + py * Qz * Rx + Pz * Qx * Ry - Pz * Qy * Rx - py * Qx * Rz - px * Qz * Ry) = 0 Then
            px += 1
            Qx += 1
            Rx += 1
            If (px * Qy * Rz + py * Qz * Rx + Pz * Qx * Ry - Pz * Qy * Rx - py * Qx * Rz - px * Qz * Ry) = 0 Then
                py += 1
                Qy += 1
                Ry += 1
                If (px * Qy * Rz + py * Qz * Rx + Pz * Qx * Ry - Pz * Qy * Rx - py * Qx * Rz - px * Qz * Ry) = 0 Then
                    Pz += 1
                    Qz += 1
                    Rz += 1
                End If
            End If
        End If


        Yq = Qy * Rz + py * Qz + Pz * Ry - Pz * Qy - py * Rz - Qz * Ry

        Xq = px * Rz + Qz * Rx + Pz * Qx - Pz * Rx - Qx * Rz - px * Qz

        Zq = px * Qy + py * Rx + Qx * Ry - Qy * Rx - py * Qx - px * Ry


        If Yq = 0 Then
            If Xq > 0 Then
                myInts(0) = 0
            Else
                myInts(0) = CSng(Math.PI)
            End If
        Else
            myInts(0) = CSng(Math.Atan(Yq / Xq))
            If Xq < 0 Then
                myInts(0) = myInts(0) + Math.PI
            End If
        End If


        ' Tilt from +z, which becomes 0 to 180 degrees after the conversion below.
        myInts(1) = Zq / Hypot(Yq, Xq, Zq)
        myInts(1) = CSng(Math.Acos(myInts(1)))

        myInts(0) = CSng(myInts(0) * (180 / Math.PI))
        myInts(1) = CSng(myInts(1) * (180 / Math.PI))


        JustAngles = myInts
    End Function

    ''' <summary>
    ''' Moves each vertex of myFS.FrVH outward by FW along both edges that meet there, so a
    ''' rectangle grows by FW on every side: with FW = 0.05, a 1 by 1 rectangle becomes 1.1 by 1.1
    ''' about the same centre. An outline that fails the opposite-sides test is logged,
    ''' FrameAndDividerName is set to an empty string, and the vertices are left as they were.
    ''' </summary>
    Public Sub CalculateFrameVertices(ByVal PM As clsProjectManager, ByVal FW As Single, ByRef myFS As clsIDFFenestrationSurface)
        'Calculates the co-ordinates of the frame

        Dim v As Long
        Dim LastVert As Long
        LastVert = myFS.noVertices - 1

        Dim nor(LastVert) As Single

        Dim VWs(LastVert, 2) As Single
        Dim ShiftVWs(LastVert, 2) As Single
        Dim ddx As Single
        Dim ddy As Single
        Dim ddz As Single

        Dim RectOrNot As Boolean

        ' VWs(v) is the incoming edge at vertex v, running from v-1 (or from the last vertex when
        ' v is 0) to v, scaled to length FW. nor(v) keeps that edge's length for the shape test.
        For v = 0 To LastVert
            If v = 0 Then
                ddx = myFS.FrVH.Coord(0, 0) - myFS.FrVH.Coord(LastVert, 0)
                ddy = myFS.FrVH.Coord(0, 1) - myFS.FrVH.Coord(LastVert, 1)
                ddz = myFS.FrVH.Coord(0, 2) - myFS.FrVH.Coord(LastVert, 2)
            Else
                ddx = myFS.FrVH.Coord(v, 0) - myFS.FrVH.Coord(v - 1, 0)
                ddy = myFS.FrVH.Coord(v, 1) - myFS.FrVH.Coord(v - 1, 1)
                ddz = myFS.FrVH.Coord(v, 2) - myFS.FrVH.Coord(v - 1, 2)
            End If

            nor(v) = Hypot(ddx, ddy, ddz)
            VWs(v, 0) = FW * (ddx / nor(v))
            VWs(v, 1) = FW * (ddy / nor(v))
            VWs(v, 2) = FW * (ddz / nor(v))
        Next v
        ' move them internal to the glazing hole

        RectOrNot = False
        ' Only edge lengths are compared: there must be at least four vertices, and edges 0 and 2,
        ' and edges 1 and 3, must match within 0.01. Corner angles are not checked.
        If LastVert >= 3 AndAlso IsWithin(0.01, nor(0), nor(2)) AndAlso IsWithin(0.01, nor(1), nor(3)) Then RectOrNot = True
        If Not RectOrNot Then
            AddCommentToLogFile(PM, FmtStr("STR_CouldNotAnalyseFrameNonRect"))
            myFS.FrameAndDividerName = ""
            Exit Sub
        End If
        ' ShiftVWs(v) is the negated outgoing edge direction at v, taken from VWs of the next
        ' vertex, with the last vertex wrapping to vertex 0.
        For v = 0 To LastVert - 1
            ShiftVWs(v, 0) = -VWs(v + 1, 0)
            ShiftVWs(v, 1) = -VWs(v + 1, 1)
            ShiftVWs(v, 2) = -VWs(v + 1, 2)
        Next v
        ShiftVWs(LastVert, 0) = -VWs(0, 0)
        ShiftVWs(LastVert, 1) = -VWs(0, 1)
        ShiftVWs(LastVert, 2) = -VWs(0, 2)

        ' Each corner moves forward along its incoming edge and back along its outgoing edge. For
        ' corner (1,0) of (0,0),(1,0),(1,1),(0,1), the move is (FW,0) plus (0,-FW), giving
        ' (1+FW,-FW). The corner moves outward for either winding order.
        For v = 0 To LastVert
            myFS.FrVH.Coord(v, 0) = myFS.FrVH.Coord(v, 0) + (VWs(v, 0) + ShiftVWs(v, 0))
            myFS.FrVH.Coord(v, 1) = myFS.FrVH.Coord(v, 1) + (VWs(v, 1) + ShiftVWs(v, 1))
            myFS.FrVH.Coord(v, 2) = myFS.FrVH.Coord(v, 2) + (VWs(v, 2) + ShiftVWs(v, 2))
        Next v
    End Sub

    ''' <summary>
    ''' Returns the area of the 3D polygon in myVH, using Orientation in radians as the rotation
    ''' about z handed to TwoDPolyFromVH. Simple self-crossings cut from the flat polygon are
    ''' repeated on myVH, so the caller's vertex holder can lose vertices. GetArea sets -9999 itself
    ''' only when the flat polygon could not be built and the points are not coplanar.
    ''' </summary>
    Public Function GetArea(ByVal PM As clsProjectManager, ByRef myVH As clsIDFVertexHolder, ByVal Orientation As Single, Optional ByVal jumpOut As Boolean = False) As Single
        'this function converts the 3 space polygon to a 2D polygon and passes it to Area2DPoly function for a result

        Dim v As Long
        Dim OldVn As Long
        Dim OldV As Single

        OldVn = myVH.NumVerts - 1

        Dim my2DPoly As FlatPolygon

        my2DPoly = TwoDPolyFromVH(PM, myVH, Orientation, jumpOut)
        ' TwoDPolyFromVH returns Nothing only when jumpOut is set and its final length check
        ' fails.
        If my2DPoly Is Nothing Then
            If Not allPointsCoPlanar(myVH) Then
                GetArea = -9999
                Exit Function
            Else
                ErrorOhHeckExport(PM, "")
            End If
        End If

        Dim CutsAndHacks As SimpleTwistCuts
        ' get the number of changes to the points, and the relevant vertex
        CutsAndHacks = CutOffSimpleTwists(my2DPoly, OldVn)

        ' The loop below replays KitSize + 1 cuts, and OldVn drops by the same count so that it
        ' stays the flat polygon's last index. Each cut is repeated on myVH: RelocateVertex is
        ' called on the index before the dropped one with the recorded distance, and then
        ' DropVertex is called on the dropped index.
        If CutsAndHacks IsNot Nothing Then
            OldVn = OldVn - (CutsAndHacks.KitSize + 1)
            DBGMSG(PM, "Had to untangle a surface to get the area")
            For v = 0 To CutsAndHacks.KitSize
                myVH.RelocateVertex(CutsAndHacks.RepIndex(v) - 1, CutsAndHacks.RepDist(v))
                myVH.DropVertex(CutsAndHacks.RepIndex(v), False)
            Next v
            myVH.PurgeRedundant()
        End If

        Dim RunTot As Single
        RunTot = 0
        Dim PrevCoord(0 To 1) As Single
        Dim Coord(0 To 1) As Single
        Dim NextCoord(0 To 1) As Single
        ' The winding total is worked out again on the flat polygon after the cuts. Its sign is
        ' passed to Area2DPoly, so that function does not need to sum it again.
        For v = 0 To OldVn
            Coord = my2DPoly.GetPoint(v)
            If v = 0 Then
                PrevCoord = my2DPoly.GetPoint(OldVn)
            Else
                PrevCoord = my2DPoly.GetPoint(v - 1)
            End If
            If v = OldVn Then
                NextCoord = my2DPoly.GetPoint(0)
            Else
                NextCoord = my2DPoly.GetPoint(v + 1)
            End If
            OldV = GetLineHeading(PM, Coord, NextCoord) - GetLineHeading(PM, PrevCoord, Coord)
            If OldV > 180 Then
                OldV = OldV - 360
            ElseIf OldV < -180 Then
                OldV = OldV + 360
            End If
            RunTot = RunTot + OldV
        Next v
        ' A total not within 0.1 degrees of 360 of its own sign goes to ErrorAndExit, with the
        ' message and code chosen by AllPointsCoPlanar.
        If RunTot > 0 Then
            If Not IsWithin(0.1, RunTot, 360) Then
                If allPointsCoPlanar(myVH) Then
                    ErrorAndExit(PM, FmtStr("STR_UnableToAnalysePolygon"), "0070")
                Else
                    ErrorAndExit(PM, FmtStr("FMT_SurfaceCoordinatesNotCoPlanar", myVH.ReportedName), "0142")
                End If

            End If
        Else
            If Not IsWithin(0.1, RunTot, -360) Then
                If allPointsCoPlanar(myVH) Then
                    ErrorAndExit(PM, FmtStr("STR_UnableToAnalysePolygon"), "0070")
                Else
                    ErrorAndExit(PM, FmtStr("FMT_SurfaceCoordinatesNotCoPlanar", myVH.ReportedName), "0142")
                End If
            End If
        End If

        ' Limit is OldVn, so only indices 0 to OldVn of my2DPoly are used.
        GetArea = Area2DPoly(PM, my2DPoly, OldVn, RunTot)

    End Function


    ''' <summary>
    ''' Copies the first Limit + 1 points of my2DPoly into a new FlatPolygon, in the order whose
    ''' heading turns sum negative, and returns PlanAreaComplexShape's ear-clipped area for that
    ''' copy. The points of the polygon passed in are only read.
    ''' </summary>
    Public Function Area2DPoly(ByVal PM As clsProjectManager, ByVal my2DPoly As FlatPolygon, ByVal Limit As Long, Optional ByVal RunTot As Single = -1) As Single
        ' seems to think that the polygon is going clockwise, which is correct for facing points
        ' when looking at the outside of the poly.  It does not like anticlockwise polygons!!
        ' flipped orders will usually go anti-clockwise, so points may need to be attacked
        ' in reverse order

        Dim v As Long
        Dim OldVn As Long
        OldVn = Limit
        Dim OldV As Single
        Dim myVert As Long
        ' -1 marks that no winding total was supplied, so it is summed here. The sum starts from
        ' that -1, which shifts it by one degree; only its sign is used below.
        If RunTot = -1 Then
            Dim PrevCoord(0 To 1) As Single
            Dim Coord(0 To 1) As Single
            Dim NextCoord(0 To 1) As Single
            For v = 0 To OldVn
                Coord = my2DPoly.GetPoint(v)
                If v = 0 Then
                    PrevCoord = my2DPoly.GetPoint(OldVn)
                Else
                    PrevCoord = my2DPoly.GetPoint(v - 1)
                End If
                If v = OldVn Then
                    NextCoord = my2DPoly.GetPoint(0)
                Else
                    NextCoord = my2DPoly.GetPoint(v + 1)
                End If
                OldV = GetLineHeading(PM, Coord, NextCoord) - GetLineHeading(PM, PrevCoord, Coord)
                If OldV > 180 Then
                    OldV = OldV - 360
                ElseIf OldV < -180 Then
                    OldV = OldV + 360
                End If
                RunTot = RunTot + OldV
            Next v
        End If
        Dim my2DmyPoly As New FlatPolygon
        ' A positive total, which means clockwise seen from above, is read backwards so that the
        ' new polygon turns left at convex corners, as IsPolygonEar expects. For example,
        ' (0,0),(0,1),(1,1),(1,0) becomes (1,0),(1,1),(0,1),(0,0).
        If RunTot > 0 Then
            For myVert = 0 To OldVn
                my2DmyPoly.AddCoord(my2DPoly.X(OldVn - myVert), my2DPoly.Y(OldVn - myVert))
            Next myVert
        Else
            For myVert = 0 To OldVn
                my2DmyPoly.AddCoord(my2DPoly.X(myVert), my2DPoly.Y(myVert))
            Next myVert
        End If
        ' Magnetise and Iron run with tolerance 0.0001, and only on polygons that allow co-located
        ' points.
        If my2DmyPoly.AllowCoLocation Then
            my2DmyPoly.Magnetise(0.0001)
            my2DmyPoly.Iron(0.0001)
        End If

        Area2DPoly = PlanAreaComplexShape(PM, my2DmyPoly)
    End Function

    ''' <summary>
    ''' Lays the 3D polygon flat. Vertex 0 goes to the origin and each edge is rotated about z by
    ''' Orientation radians. Each rotated edge keeps its x, and its y-z part becomes a 2D y step of
    ''' length hypot(dy, dz). With Orientation equal to AnglesAndArea's azimuth, the normal's
    ''' horizontal part ends up along +y, so the surface's level direction runs along x. Every
    ''' length check except the last one only logs through DBGMSG.
    ''' </summary>
    Public Function TwoDPolyFromVH(ByVal PM As clsProjectManager, ByVal myVH As clsIDFVertexHolder, ByVal Orientation As Single, Optional ByVal jumpOut As Boolean = False) As FlatPolygon

        ' The bound of 10 only checks units: radians from AnglesAndArea stay between about -1.6
        ' and 4.8, and a value outside the bound just produces a debug message.
        If Orientation > 10 Or Orientation < -10 Then
            DBGMSG(PM, "It looks like angle is being entered as degrees, but should be radians")
        End If


        Dim v As Long
        Dim OldVn As Long
        Dim pt As Long

        OldVn = myVH.NumVerts - 1
        Dim my3DPoly(OldVn, 2) As Single
        Dim modMoveX As Single
        Dim modMove3DY As Single
        Dim modMoveZ As Single
        Dim modMove2DY As Single
        Dim trueLen2D, trueLen3D, derivedLen3D, derivedLen2D As Single

        my3DPoly(0, 0) = 0
        my3DPoly(0, 1) = 0
        my3DPoly(0, 2) = 0

        ' A z spread above 0 but below 0.001 is treated as level, and every z is set to vertex 0's
        ' z. myVH is a class reference, so this changes the caller's vertices even though it is
        ' passed ByVal.
        Dim isPlanar = myVH.ZRange
        If isPlanar > 0 AndAlso isPlanar < 0.001 Then
            For v = 1 To OldVn
                myVH.Coord(v, 2) = myVH.Coord(0, 2)
            Next v
        End If

        ' trueLen3D starts as the length of the closing edge, from the last vertex to vertex 0.
        ' Vertex 0 sits at the origin after rotation, so this length should equal the rotated last
        ' vertex's distance from the origin, which is checked after the loop.
        trueLen3D = Hypot(myVH.Coord(OldVn, 0) - myVH.Coord(0, 0), myVH.Coord(OldVn, 1) - myVH.Coord(0, 1), myVH.Coord(OldVn, 2) - myVH.Coord(0, 2))

        For pt = 1 To OldVn
            modMoveX = myVH.Coord(pt, 0) - myVH.Coord(pt - 1, 0)
            modMove3DY = myVH.Coord(pt, 1) - myVH.Coord(pt - 1, 1)
            modMoveZ = myVH.Coord(pt, 2) - myVH.Coord(pt - 1, 2)
            ' Standard rotation about z, applied to edge differences and accumulated from vertex 0
            ' outward; z is carried through unchanged.
            my3DPoly(pt, 0) = CSng(my3DPoly(pt - 1, 0) + modMoveX * Math.Cos(Orientation) - modMove3DY * Math.Sin(Orientation))
            my3DPoly(pt, 1) = CSng(my3DPoly(pt - 1, 1) + modMove3DY * Math.Cos(Orientation) + modMoveX * Math.Sin(Orientation))
            my3DPoly(pt, 2) = my3DPoly(pt - 1, 2) + modMoveZ

            ' Here trueLen2D is the original 3D edge length and derivedLen2D the rotated one. A
            ' rotation keeps lengths, so a mismatch above 0.1 only logs a message.
            trueLen2D = Hypot(myVH.Coord(pt, 0) - myVH.Coord(pt - 1, 0), myVH.Coord(pt, 1) - myVH.Coord(pt - 1, 1), myVH.Coord(pt, 2) - myVH.Coord(pt - 1, 2))
            derivedLen2D = Hypot(my3DPoly(pt, 0) - my3DPoly(pt - 1, 0), my3DPoly(pt, 1) - my3DPoly(pt - 1, 1), my3DPoly(pt, 2) - my3DPoly(pt - 1, 2))
            If Not IsWithin(0.1, trueLen2D, derivedLen2D) Then
                DBGMSG(PM, "DEBUG Message: Possible 3d vertex failure:" & vbCrLf & vbCrLf & myVH.ReportedName)
            End If
        Next pt

        derivedLen3D = Hypot(my3DPoly(OldVn, 0), my3DPoly(OldVn, 1), my3DPoly(OldVn, 2))
        If Not IsWithin(0.1, trueLen3D, derivedLen3D) Then
            DBGMSG(PM, "DEBUG Message: Equivalent 3d polygon calculation failed:" & vbCrLf & vbCrLf & myVH.ReportedName)
        End If

        Dim my2DPoly As New FlatPolygon

        ' Vertex 0 is the flat origin. Each later point copies its x from the rotated x, and its y
        ' is the previous y plus a signed unfolded step.
        my2DPoly.AddCoord(0, 0)

        For pt = 1 To OldVn
            modMove3DY = my3DPoly(pt, 1) - my3DPoly(pt - 1, 1)
            modMoveZ = my3DPoly(pt, 2) - my3DPoly(pt - 1, 2)

            my2DPoly.X.Add(my3DPoly(pt, 0))

            ' The y step keeps the edge's length within the y-z plane. Level edges keep dy, rising
            ' edges step positive and falling edges step negative, so an edge with dy 3 and dz -4
            ' steps -5.
            If modMoveZ = 0 Then
                modMove2DY = modMove3DY
            ElseIf IsWithin(0.001, modMoveZ, 0) AndAlso Math.Abs(modMove3DY) > 10 * Math.Abs(modMoveZ) Then
                modMove2DY = Hypot(modMove3DY, modMoveZ)
            ElseIf modMoveZ > 0 Then
                modMove2DY = Hypot(modMove3DY, modMoveZ)
            Else
                modMove2DY = -(Hypot(modMove3DY, modMoveZ))
            End If

            my2DPoly.Y.Add(my2DPoly.Y(pt - 1) + modMove2DY)

            trueLen2D = Hypot(my3DPoly(pt, 0) - my3DPoly(pt - 1, 0), my3DPoly(pt, 1) - my3DPoly(pt - 1, 1), _
                my3DPoly(pt, 2) - my3DPoly(pt - 1, 2))
            derivedLen2D = Hypot(my2DPoly.X(pt) - my2DPoly.X(pt - 1), my2DPoly.Y(pt) - my2DPoly.Y(pt - 1))
            If Not IsWithin(0.1, derivedLen2D, trueLen2D) Then
                DBGMSG(PM, "Possible 2d vertex failure:" & vbCrLf & vbCrLf & myVH.ReportedName)
            End If
            ' Salvage check: the flat point's distance from the origin must match the rotated 3D
            ' point's distance within 0.1. If it does not, the step is applied with the opposite
            ' sign, so a +5 step is redone as -5 from the previous y.
            trueLen3D = Hypot(my3DPoly(pt, 0), my3DPoly(pt, 1), my3DPoly(pt, 2))
            derivedLen2D = Hypot(my2DPoly.X(pt), my2DPoly.Y(pt))
            If Not IsWithin(0.1, trueLen3D, derivedLen2D) Then
                DBGMSG(PM, "Vertex salvage:" & vbCrLf & vbCrLf & myVH.ReportedName)
                my2DPoly.Y(pt) = my2DPoly.Y(pt - 1) - modMove2DY
            End If
        Next pt

        ' The final check compares the last flat vertex's distance from the origin with the
        ' rotated closing-edge length. On failure, jumpOut returns Nothing to the caller;
        ' otherwise ErrorAndExit gets code 0143 for coplanar points and 0144 for the rest.
        derivedLen2D = Hypot(my2DPoly.X(OldVn), my2DPoly.Y(OldVn))
        If Not IsWithin(0.1, derivedLen3D, derivedLen2D) Then
            DBGMSG(PM, "Equivalent 2d polygon calculation failed:" & vbCrLf & vbCrLf & myVH.ReportedName)
            If jumpOut Then
                TwoDPolyFromVH = Nothing
                Exit Function
            End If
            If allPointsCoPlanar(myVH) Then
                ErrorAndExit(PM, FmtStr("STR_UnableToAnalysePolygon"), "0143")
            Else
                ErrorAndExit(PM, FmtStr("FMT_SurfaceCoordinatesNotCoPlanar", myVH.ReportedName), "0144")
            End If
        End If

        TwoDPolyFromVH = my2DPoly
    End Function


    ''' <summary>
    ''' Scans windows of four consecutive vertices. Where the first and third edges of a window
    ''' cross, the second vertex moves to the crossing and the third is dropped, which turns a small
    ''' bow-tie into a single corner. Each cut records the dropped index and the distance from the
    ''' window's first vertex to the crossing. Returns Nothing when nothing crosses; my2DPoly is
    ''' changed in place.
    ''' </summary>
    Function CutOffSimpleTwists(ByRef my2DPoly As FlatPolygon, ByVal Limit As Long) As SimpleTwistCuts
        Dim point2(0 To 1) As Single
        Dim point3(0 To 1) As Single
        Dim point4(0 To 1) As Single
        Dim point1(0 To 1) As Single
        Dim v As Long
        v = Limit
        Dim v1 As Long
        v1 = 2
        Dim v2 As Long
        Dim v3 As Long
        Dim v4 As Long
        Dim CrossX As Single
        Dim CrossY As Single
        Dim CutsAndHacks As SimpleTwistCuts
        Dim NumFound As Long
        NumFound = 0
        Dim distXY As Single
        distXY = 0

        ' v is the current last index and shrinks with each cut. v1 runs from 2 to v + 2, so
        ' windows ending at each vertex are tested, including those that wrap past the end. A hit
        ' leaves v1 unchanged, so the new corner is tested again.
        Do While v1 <= v + 2

            ' With fewer than four points no two edges are non-adjacent, so the scan stops.
            If v < 3 Then Exit Do
            ' Indices v1-3, v1-2, v1-1 and v1 are wrapped into 0 to v; for v = 3 and v1 = 2 they
            ' are 3, 0, 1 and 2.
            v2 = v1 - 3
            If v2 < 0 Then v2 = v2 + (v + 1)
            point2 = my2DPoly.GetPoint(v2)
            v3 = v1 - 2
            If v3 < 0 Then v3 = v3 + (v + 1)
            point3 = my2DPoly.GetPoint(v3)

            v4 = v1 - 1
            If v4 < 0 Then v4 = v4 + (v + 1)
            If v4 > v Then v4 = v4 - (v + 1)
            point4 = my2DPoly.GetPoint(v4)

            v2 = v1
            If v2 > v Then v2 = v2 - (v + 1)
            point1 = my2DPoly.GetPoint(v2)

            ' When co-location is allowed, a window whose two edges have endpoints within 0.00001
            ' of each other is skipped rather than treated as a crossing.
            If my2DPoly.AllowCoLocation Then
                If PointsWithin(point2, point4, 0.00001) _
                    OrElse PointsWithin(point2, point1, 0.00001) _
                    OrElse PointsWithin(point3, point4, 0.00001) _
                    OrElse PointsWithin(point3, point1, 0.00001) _
                    Then
                    v1 = v1 + 1
                    Continue Do
                End If
            End If
            ' Example: for (0,0),(1,1),(1,0),(0,1), the window at v1 = 3 has edges (0,0)-(1,1) and
            ' (1,0)-(0,1), which cross at (0.5,0.5). Vertex 1 becomes (0.5,0.5), vertex 2 is
            ' dropped with RepDist 0.7071, v becomes 2, and the scan ends.
            If LinesCross(point2, point3, point4, point1, CrossX, CrossY) Then
                NumFound = NumFound + 1

                If CutsAndHacks Is Nothing Then CutsAndHacks = New SimpleTwistCuts
                distXY = (CrossX - point2(0)) * (CrossX - point2(0))
                distXY = distXY + (CrossY - point2(1)) * (CrossY - point2(1))
                distXY = CSng(Math.Sqrt(distXY))
                CutsAndHacks.RepIndex.Add(v4)
                CutsAndHacks.RepDist.Add(distXY)
                my2DPoly.X(v3) = CrossX
                my2DPoly.Y(v3) = CrossY
                my2DPoly.DropCoord(v4)
                v = v - 1
            Else
                v1 = v1 + 1
            End If
        Loop
        CutOffSimpleTwists = CutsAndHacks
    End Function

    ''' <summary>
    ''' Finds the first pair of non-adjacent edges that cross and splits my2DPoly at the crossing
    ''' into two loops. Each loop is cleaned with CornerPrep, and my2DPoly is replaced by a copy of
    ''' the loop with the larger area. Only one crossing is split per call; crossings inside either
    ''' loop are handled by CornerPrep, which calls back into this function. Returns Nothing when no
    ''' edges cross.
    ''' </summary>
    Function CutOffBigTwists(ByVal PM As clsProjectManager, ByRef my2DPoly As FlatPolygon, ByVal VLimit As Long) As BigTwistCuts
        Dim A As Long
        Dim BStart As Long
        Dim BEnd As Long

        Dim APreStart(0 To 1) As Single
        Dim AStart(0 To 1) As Single
        Dim BPoint1(0 To 1) As Single
        Dim BPoint2(0 To 1) As Single

        Dim CrossX As Single
        Dim CrossY As Single

        Dim myGoodPoly As FlatPolygon
        Dim myCutOffs As FlatPolygon
        Dim WentRound As Long
        Dim Success As Boolean
        Dim CutArea As Single
        Dim GoodArea As Single

        Dim CutsAndHacks As BigTwistCuts
        Dim NumFound As Long
        Dim distXY As Single
        NumFound = 0

        ' The edge ending at A starts at BStart, which is A-1, or VLimit when A is 0. It is tested
        ' against each later edge from BEnd to BEnd + 1, skipping the edge that ends at BStart.
        For A = 0 To VLimit - 2
            BStart = A - 1
            If BStart < 0 Then BStart = VLimit
            APreStart = my2DPoly.GetPoint(BStart)
            AStart = my2DPoly.GetPoint(A)
            For BEnd = A + 1 To VLimit - 1
                If BEnd + 1 = BStart Then Continue For
                BPoint1 = my2DPoly.GetPoint(BEnd)
                BPoint2 = my2DPoly.GetPoint(BEnd + 1)
                If my2DPoly.AllowCoLocation Then
                    If PointsWithin(APreStart, BPoint1, 0.00001) _
                        OrElse PointsWithin(APreStart, BPoint2, 0.00001) _
                        OrElse PointsWithin(AStart, BPoint1, 0.00001) _
                        OrElse PointsWithin(AStart, BPoint2, 0.00001) _
                        Then
                        Continue For
                    End If
                End If
                If LinesCross(APreStart, AStart, BPoint1, BPoint2, CrossX, CrossY) Then
                    NumFound = NumFound + 1
                    If CutsAndHacks Is Nothing Then CutsAndHacks = New BigTwistCuts

                    myGoodPoly = New FlatPolygon
                    myCutOffs = New FlatPolygon

                    ' The first loop starts at the crossing X and walks from A up to BEnd; for A =
                    ' 1, BEnd = 3 and VLimit = 5 it is X, 1, 2, 3. The wrap-round pass below runs
                    ' only if VLimit is reached first.
                    myGoodPoly.AddCoord(CrossX, CrossY)

                    Success = False
                    WentRound = A
                    Do

                        myGoodPoly.AddCoord(my2DPoly.X(WentRound), my2DPoly.Y(WentRound))
                        If WentRound = BEnd Then
                            Success = True
                            Exit Do
                        End If
                        If WentRound = VLimit Then Exit Do
                        WentRound = WentRound + 1
                    Loop

                    If Not Success Then
                        WentRound = 0
                        Do
                            myGoodPoly.AddCoord(my2DPoly.X(WentRound), my2DPoly.Y(WentRound))
                            If WentRound = BEnd Then
                                Success = True
                                Exit Do
                            End If
                            If WentRound = VLimit Then Exit Do
                            WentRound = WentRound + 1
                        Loop
                    End If

                    ' The second loop starts at X and walks from BEnd + 1 round to BStart,
                    ' wrapping from VLimit to 0; in the same example it is X, 4, 5, 0.
                    myCutOffs.AddCoord(CrossX, CrossY)
                    Success = False
                    WentRound = BEnd + 1
                    Do
                        myCutOffs.AddCoord(my2DPoly.X(WentRound), my2DPoly.Y(WentRound))
                        If WentRound = BStart Then
                            Success = True
                            Exit Do
                        End If
                        If WentRound = VLimit Then Exit Do
                        WentRound = WentRound + 1
                    Loop

                    If Not Success Then
                        WentRound = 0
                        Do
                            myCutOffs.AddCoord(my2DPoly.X(WentRound), my2DPoly.Y(WentRound))
                            If WentRound = BStart Then
                                Success = True
                                Exit Do
                            End If
                            If WentRound = VLimit Then Exit Do
                            WentRound = WentRound + 1
                        Loop
                    End If

                    Dim Scrap1 As Long
                    Dim Scrap2 As Long

                    ' These counts, less three, are taken before CornerPrep trims the loops; the
                    ' count for the discarded loop is stored in SevIndex.
                    Scrap1 = myGoodPoly.NumVerts - 3
                    Scrap2 = myCutOffs.NumVerts - 3
                    ' Each loop is cleaned first, which may recurse through CutOffBigTwists. A
                    ' loop left with fewer than three points scores -10 so that the other loop
                    ' wins; if both fail, ErrorOhHeckExport is called with 5021.
                    CornerPrep(PM, myGoodPoly)

                    If myGoodPoly.NumVerts() < 3 Then
                        GoodArea = -10
                        DBGMSG(PM, "Forfeit")
                    Else
                        GoodArea = Area2DPoly(PM, myGoodPoly, myGoodPoly.NumVerts - 1)
                    End If
                    CornerPrep(PM, myCutOffs)
                    If myCutOffs.NumVerts() < 3 Then
                        CutArea = -10
                        DBGMSG(PM, "Forfeit")
                        If GoodArea = -10 Then
                            ErrorOhHeckExport(PM, "5021")
                        End If
                    Else
                        CutArea = Area2DPoly(PM, myCutOffs, myCutOffs.NumVerts - 1)
                    End If

                    ' The larger area is kept. RepIndex and RepDist record where the discarded
                    ' loop left the kept one: BEnd + 1 with the distance from BPoint1 when the
                    ' first loop is kept, otherwise A with the distance from APreStart.
                    If GoodArea > CutArea Then
                        CutsAndHacks.RepIndex.Add(BEnd + 1)
                        CutsAndHacks.SevIndex.Add(Scrap2)
                        distXY = (CrossX - BPoint1(0)) * (CrossX - BPoint1(0))
                        distXY = distXY + (CrossY - BPoint1(1)) * (CrossY - BPoint1(1))
                        distXY = CSng(Math.Sqrt(distXY))
                        CutsAndHacks.RepDist.Add(distXY)

                        ' my2DPoly is ByRef, so the caller's variable now refers to this new
                        ' polygon.
                        my2DPoly = New FlatPolygon
                        my2DPoly.CopyPoly(myGoodPoly)
                    Else
                        CutsAndHacks.RepIndex.Add(A)
                        CutsAndHacks.SevIndex.Add(Scrap1)
                        distXY = (CrossX - APreStart(0)) * (CrossX - APreStart(0))
                        distXY = distXY + (CrossY - APreStart(1)) * (CrossY - APreStart(1))
                        distXY = CSng(Math.Sqrt(distXY))
                        CutsAndHacks.RepDist.Add(distXY)

                        my2DPoly = New FlatPolygon
                        my2DPoly.CopyPoly(myCutOffs)
                    End If

                    CutOffBigTwists = CutsAndHacks
                    Exit Function
                End If
            Next BEnd


        Next A

        CutOffBigTwists = CutsAndHacks
    End Function

    ''' <summary>
    ''' Tidies a flat polygon in place with tolerance 0.0001, then removes simple self-crossings and
    ''' then big ones, purging redundant points after each kind that found something. CornerPrep and
    ''' CutOffBigTwists call each other, and each level works on a loop split off by the level
    ''' above.
    ''' </summary>
    Sub CornerPrep(ByVal PM As clsProjectManager, ByRef my2DPoly As FlatPolygon)
        my2DPoly.Magnetise(0.0001)
        my2DPoly.Iron(0.0001)
        my2DPoly.PurgeRedundant(0.0001)

        Dim CutsAndHacks As SimpleTwistCuts
        CutsAndHacks = CutOffSimpleTwists(my2DPoly, my2DPoly.NumVerts - 1)
        If Not CutsAndHacks Is Nothing Then
            DBGMSG(PM, "Small twist within a big twist")
            my2DPoly.PurgeRedundant(0.0001)
        End If
        Dim BigCutsAndHacks As BigTwistCuts
        BigCutsAndHacks = CutOffBigTwists(PM, my2DPoly, my2DPoly.NumVerts - 1)
        If Not BigCutsAndHacks Is Nothing Then
            DBGMSG(PM, "Big twist within a big twist")
            my2DPoly.PurgeRedundant(0.0001)
        End If
    End Sub

    ''' <summary>
    ''' True only when both x and y lie within tolerance; otherwise the function's default value of
    ''' False is returned.
    ''' </summary>
    Function PointsWithin(ByVal Point1() As Single, ByVal Point2() As Single, ByVal tolerance As Single) As Boolean
        If IsWithin(tolerance, Point1(0), Point2(0)) Then
            If IsWithin(tolerance, Point1(1), Point2(1)) Then
                PointsWithin = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Tests whether segment Point1-Point2 crosses segment Point3-Point4, using slope-intercept
    ''' lines from LineEquationFromPoints, and returns the crossing through CrossX and CrossY.
    ''' Example: (0,0)-(1,1) and (1,0)-(0,1) have slopes 1 and -1 and intercepts 0 and 1, so CrossX
    ''' = (1 - 0) / (1 + 1) = 0.5 and CrossY = 0.5. CrossX can be written even when False is
    ''' returned.
    ''' </summary>
    Function LinesCross(ByVal Point1() As Single, ByVal Point2() As Single, ByVal Point3() As Single, ByVal Point4() As Single, Optional ByRef CrossX As Single = Nothing, Optional ByRef CrossY As Single = Nothing) As Boolean
        Dim realCross As Boolean
        Dim pt1 As Single
        Dim pt2 As Single
        Dim pt3 As Single
        Dim pt4 As Single
        Dim myLeftb As Single
        Dim myRightb As Single
        Dim myTopb As Single
        Dim myBotb As Single
        Dim Eq1() As Single
        Dim Eq2() As Single
        Eq1 = LineEquationFromPoints(Point1, Point2)
        Eq2 = LineEquationFromPoints(Point3, Point4)

        ' Two vertical segments, or two sloped ones with slopes within 0.0001 of each other, count
        ' as not crossing even when they overlap.
        If Eq1(2) = 1 And Eq2(2) = 1 Then
            LinesCross = False
        ElseIf Eq1(2) = 0 AndAlso Eq2(2) = 0 AndAlso IsWithin(0.0001, Eq1(0), Eq2(0)) Then
            LinesCross = False
        Else
            ' A vertical segment fixes the crossing x at its own x, and its x range shrinks to
            ' that single value.
            If Eq1(2) = 1 Then
                pt1 = Point1(0)
                pt2 = Point1(0)
                pt3 = Math.Min(Point3(0), Point4(0))
                pt4 = Math.Max(Point3(0), Point4(0))
                CrossX = Point1(0)
            ElseIf Eq2(2) = 1 Then
                pt1 = Math.Min(Point1(0), Point2(0))
                pt2 = Math.Max(Point1(0), Point2(0))
                pt3 = Point3(0)
                pt4 = Point3(0)
                CrossX = Point3(0)
            Else
                pt1 = Math.Min(Point1(0), Point2(0))
                pt2 = Math.Max(Point1(0), Point2(0))
                pt3 = Math.Min(Point3(0), Point4(0))
                pt4 = Math.Max(Point3(0), Point4(0))

                CrossX = (Eq2(1) - Eq1(1)) / (Eq1(0) - Eq2(0))

            End If
            ' If the x ranges do not overlap, there is no crossing.
            If pt2 < pt3 Then
                LinesCross = False
            ElseIf pt4 < pt1 Then
                LinesCross = False
            Else
                myLeftb = CSng(Math.Max(pt1, pt3))
                myRightb = CSng(Math.Min(pt2, pt4))

                ' For two sloped segments the crossing must lie strictly inside the shared x
                ' range, so segments that meet at an end x do not count. With a vertical segment,
                ' its x equals both bounds, so equality with the left bound is accepted.
                If CrossX > myLeftb AndAlso CrossX < myRightb Then
                    realCross = True
                ElseIf Eq1(2) = 1 Or Eq2(2) = 1 Then
                    If CrossX = myLeftb Then
                        realCross = True
                    End If
                End If
                ' CrossY is read from whichever line is not vertical.
                If realCross Then
                    If Eq1(2) = 1 Then
                        CrossY = CrossX * Eq2(0) + Eq2(1)
                    Else
                        CrossY = CrossX * Eq1(0) + Eq1(1)
                    End If

                Else
                    LinesCross = False
                    Exit Function
                End If

                pt1 = Math.Min(Point1(1), Point2(1))
                pt2 = Math.Max(Point1(1), Point2(1))
                pt3 = Math.Min(Point3(1), Point4(1))
                pt4 = Math.Max(Point3(1), Point4(1))

                myTopb = CSng(Math.Max(pt1, pt3))
                myBotb = CSng(Math.Min(pt2, pt4))
                ' The y test is inclusive, and for a vertical segment it is the only check that
                ' the crossing lies within that segment.
                If CrossY >= myTopb And CrossY <= myBotb Then
                    LinesCross = True
                Else
                    LinesCross = False
                End If
            End If
        End If
    End Function


    ''' <summary>
    ''' Moves every vertex so that vertex 0 is at the origin, then takes the determinant of each run
    ''' of three consecutive moved vertices from vertex 1 onward. A determinant larger than 0.00001
    ''' in size means vertex 0 and those three points do not share a plane. Three or fewer vertices
    ''' return True. The threshold is absolute, on a quantity in units of length cubed.
    ''' </summary>
    Public Function AllPointsCoPlanar(ByVal myVH As clsIDFVertexHolder) As Boolean


        Dim v As Long
        Dim v2 As Short
        Dim NumPoints As Long
        Dim Determinants As New clsIDFVertexHolder
        Dim Test As Single
        NumPoints = myVH.NumVerts
        Test = 0

        For v = 0 To NumPoints - 1
            For v2 = 0 To 2
                Determinants.Coord(v, v2) = myVH.Coord(v, v2) - myVH.Coord(0, v2)
            Next v2
        Next v

        For v = 1 To NumPoints - 3

            Test = Determ3(Determinants, v)
            If Test < 0 Then Test = -Test
            If Test > 0.00001 Then
                AllPointsCoPlanar = False
                Exit Function
            End If
        Next v
        AllPointsCoPlanar = True
    End Function

    ''' <summary>
    ''' Returns the compass heading in degrees from Point1 to Point2: 0 along +y, 90 along +x, 180
    ''' along -y and 270 along -x, increasing clockwise. Example: (0,0) to (1,-1) gives 90 +
    ''' Atan(1/1) = 135.
    ''' </summary>
    Public Function GetLineHeading(ByVal PM As clsProjectManager, ByVal Point1() As Single, ByVal Point2() As Single) As Single
        Dim Heading As Single
        Dim XDiff As Single
        Dim YDiff As Single

        XDiff = Point2(0) - Point1(0)
        YDiff = Point2(1) - Point1(1)

        ' Moves along an axis return exact headings; two points at the same place go to
        ' ErrorAndExit with code 0073.
        If XDiff = 0 Then
            If YDiff > 0 Then
                GetLineHeading = 0
                Exit Function
            ElseIf YDiff < 0 Then
                GetLineHeading = 180
                Exit Function
            Else
                ErrorAndExit(PM, FmtStr("STR_PolygonHas2VerticesSameLoc"), "0073")
            End If
        End If
        If YDiff = 0 Then
            If XDiff > 0 Then
                GetLineHeading = 90
            Else
                GetLineHeading = 270
            End If
            Exit Function
        End If

        ' Each quadrant starts from its axis heading in radians and adds the Atan of the ratio
        ' that measures the clockwise swing from that axis; the sum is converted to degrees below.
        If XDiff > 0 And YDiff > 0 Then
            Heading = CSng(Math.Atan(XDiff / YDiff))
        ElseIf XDiff > 0 And YDiff < 0 Then
            YDiff = -YDiff
            Heading = CSng(((Math.PI / 180) * 90) + Math.Atan(YDiff / XDiff))
        ElseIf XDiff < 0 And YDiff < 0 Then
            YDiff = -YDiff : XDiff = -XDiff
            Heading = CSng(((Math.PI / 180) * 180) + Math.Atan(XDiff / YDiff))
        ElseIf XDiff < 0 And YDiff > 0 Then
            XDiff = -XDiff
            Heading = CSng(((Math.PI / 180) * 270) + Math.Atan(YDiff / XDiff))
        End If

        Heading = CSng(Heading * (180 / Math.PI))
        GetLineHeading = Heading
        Exit Function

    End Function
    ''' <summary>
    ''' Ear clipping: repeatedly finds the first vertex that IsPolygonEar accepts, adds the area of
    ''' the triangle it makes with its neighbours, and drops it, until three points remain. The
    ''' polygon should be in the order Area2DPoly produces, with left turns at convex corners, and
    ''' it is modified in place. Example: (0,0),(1,0),(1,1),(0,1) clips vertex 0 for 0.5 and leaves
    ''' a triangle of 0.5, a total of 1.
    ''' </summary>
    Public Function PlanAreaComplexShape(ByVal PM As clsProjectManager, ByVal my2DPoly As FlatPolygon) As Single
        ' This line area procedure uses triangles to work out the area

        Dim v As Long
        Dim LastVert As Long
        Dim B(0 To 1) As Single
        Dim C(0 To 1) As Single
        Dim D(0 To 1) As Single
        Dim BigTriangle As Single
        Dim RunPot As Single
        Dim SmallRotTriangle As Boolean
        RunPot = 0
        Do
            If my2DPoly.NumVerts <= 3 Then Exit Do

            LastVert = my2DPoly.NumVerts - 1
            For v = 0 To LastVert
                SmallRotTriangle = IsPolygonEar(PM, my2DPoly, v, my2DPoly.AllowCoLocation)
                If SmallRotTriangle Then Exit For
            Next v
            ' If no ear is found, points are drawn together with Magnetise and Iron and the search
            ' is repeated allowing contact with the triangle's edges. If there is still no ear,
            ' ErrorAndExit is called with 0074.
            If Not SmallRotTriangle Then
                my2DPoly.Magnetise(0.0001)
                my2DPoly.Iron(0.0001)
                For v = 0 To LastVert
                    SmallRotTriangle = IsPolygonEar(PM, my2DPoly, v, True)
                    If SmallRotTriangle Then
                        DBGMSG(PM, "Surface has non-consecutive vertices in contact.")
                        Exit For
                    End If
                Next v
            End If

            If Not SmallRotTriangle Then
                ErrorAndExit(PM, FmtStr("STR_UnableToAnalysePolygon"), "0074")
            End If

            ' v still holds the ear index the loop stopped at, so the triangle is that vertex and
            ' its two neighbours.
            B = my2DPoly.GetPoint(v - 1)
            C = my2DPoly.GetPoint(v)
            D = my2DPoly.GetPoint(v + 1)
            BigTriangle = TriangleAreaFromCoords(B, C, D)
            my2DPoly.DropCoord(v)
            RunPot = RunPot + BigTriangle
            ' When co-location is allowed, redundant points are purged with zero tolerance after
            ' each drop.
            If my2DPoly.AllowCoLocation Then
                If my2DPoly.PurgeRedundant(0) Then
                    DBGMSG(PM, "Purge redundant vertex from complex shape")
                End If
            End If

        Loop

        ' The last three points form the final triangle; a polygon with fewer than three points
        ' adds nothing here.
        If my2DPoly.NumVerts = 3 Then
            B(0) = my2DPoly.X(0)
            B(1) = my2DPoly.Y(0)
            C(0) = my2DPoly.X(1)
            C(1) = my2DPoly.Y(1)
            D(0) = my2DPoly.X(2)
            D(1) = my2DPoly.Y(2)
            BigTriangle = TriangleAreaFromCoords(B, C, D)

            RunPot = RunPot + BigTriangle
        End If

        ' Triangle areas are magnitudes, so the total is zero or less only when nothing was added
        ' or every triangle was flat; that case goes to ErrorAndExit with 0075.
        If RunPot <= 0 Then
            ErrorAndExit(PM, FmtStr("STR_ErrorCalcAreaComplexPolyNeg"), "0075")
        End If
        PlanAreaComplexShape = RunPot
    End Function

    ''' <summary>
    ''' Half the shoelace sum for three points, returned as a magnitude; (0,0),(1,0),(0,1) gives 0.5
    ''' in either order.
    ''' </summary>
    Public Function TriangleAreaFromCoords(ByVal c1() As Single, ByVal c2() As Single, ByVal c3() As Single) As Single
        Dim myAns As Single

        myAns = CSng(0.5 * (c1(0) * (c2(1) - c3(1)) + c2(0) * (c3(1) - c1(1)) + c3(0) * (c1(1) - c2(1))))
        If -myAns > myAns Then
            TriangleAreaFromCoords = -myAns
        Else
            TriangleAreaFromCoords = myAns
        End If
    End Function

    ''' <summary>
    ''' Decides whether vertex myVertNo can be clipped as an ear. Straight-through corners (a turn
    ''' of 0 or plus or minus 180) are accepted at once and right turns (a positive heading change)
    ''' are rejected. For a left turn, every other vertex must lie outside the triangle made with
    ''' the two neighbours. allowContact lets a vertex lying exactly on one of the triangle's edge
    ''' lines count as outside.
    ''' </summary>
    Public Function IsPolygonEar(ByVal PM As clsProjectManager, ByVal my2DPoly As FlatPolygon, ByVal myVertNo As Long, ByVal allowContact As Boolean) As Boolean
        Dim v1(0 To 1) As Single
        Dim v2(0 To 1) As Single
        Dim v3(0 To 1) As Single
        Dim LineHead As Single
        Dim hi1 As Long
        Dim hi3 As Long
        Dim thisGuy As Long
        Dim thatGuy As Long
        Dim v As Long

        hi1 = my2DPoly.NumVerts - 1
        If myVertNo = 0 Then
            v1(0) = my2DPoly.X(hi1)
            v1(1) = my2DPoly.Y(hi1)
        Else
            v1(0) = my2DPoly.X(myVertNo - 1)
            v1(1) = my2DPoly.Y(myVertNo - 1)
        End If
        v2(0) = my2DPoly.X(myVertNo)
        v2(1) = my2DPoly.Y(myVertNo)
        If myVertNo = hi1 Then
            v3(0) = my2DPoly.X(0)
            v3(1) = my2DPoly.Y(0)
        Else
            v3(0) = my2DPoly.X(myVertNo + 1)
            v3(1) = my2DPoly.Y(myVertNo + 1)
        End If

        ' Same heading-change rule as the winding totals, wrapped into -180 to 180.
        LineHead = GetLineHeading(PM, v2, v3) - GetLineHeading(PM, v1, v2)
        If LineHead > 180 Then
            LineHead = LineHead - 360
        ElseIf LineHead < -180 Then
            LineHead = LineHead + 360
        End If
        If LineHead = -180 Or LineHead = 0 Or LineHead = 180 Then
            IsPolygonEar = True
            Exit Function
        ElseIf LineHead > 0 Then
            IsPolygonEar = False
            Exit Function
        End If

        Dim MyRoof As Long
        Dim TheirRoof As Long
        Dim MyFloor As Long
        Dim MyE As Long
        Dim TheirE As Long
        Dim FloorE As Long
        Dim allClear As Boolean

        Dim MyEq() As Single
        Dim TheirEq() As Single
        Dim FloorEq() As Single
        ' Each side of the triangle becomes a line, and the side of that line holding the
        ' triangle's third vertex is stored as a code from CompareCoordToLine.
        MyEq = LineEquationFromPoints(v1, v2)
        TheirEq = LineEquationFromPoints(v2, v3)
        FloorEq = LineEquationFromPoints(v3, v1)

        MyRoof = CompareCoordToLine(MyEq, v3(0), v3(1))
        TheirRoof = CompareCoordToLine(TheirEq, v1(0), v1(1))
        MyFloor = CompareCoordToLine(FloorEq, v2(0), v2(1))

        ' The three triangle vertices are left out of the scan, with their indices wrapped at both
        ' ends.
        If myVertNo = 0 Then
            thisGuy = hi1
            thatGuy = 0
            hi3 = 1
        ElseIf myVertNo = hi1 Then
            thisGuy = hi1 - 1
            thatGuy = hi1
            hi3 = 0
        Else
            thisGuy = myVertNo - 1
            thatGuy = myVertNo
            hi3 = myVertNo + 1
        End If

        For v = 0 To hi1
            If v <> thisGuy Then
                If v <> thatGuy Then
                    If v <> hi3 Then
                        MyE = CompareCoordToLine(MyEq, my2DPoly.X(v), my2DPoly.Y(v))
                        TheirE = CompareCoordToLine(TheirEq, my2DPoly.X(v), my2DPoly.Y(v))
                        FloorE = CompareCoordToLine(FloorEq, my2DPoly.X(v), my2DPoly.Y(v))

                        ' A vertex is clear when it lies on the far side of at least one of the
                        ' three lines from the triangle; a vertex exactly on a line (code 2)
                        ' counts as clear only with allowContact. For vertex 0 of
                        ' (0,0),(1,0),(1,1),(0,1), point (1,1) gets code 3 against the line
                        ' through (1,0) and (0,1), where the triangle's code is 1, so it is clear.
                        allClear = False
                        If MyE <> MyRoof Then
                            If MyE <> 2 Or allowContact Then
                                allClear = True
                                GoTo ClearChecked
                            End If
                        End If
                        If TheirE <> TheirRoof Then
                            If TheirE <> 2 Or allowContact Then
                                allClear = True
                                GoTo ClearChecked
                            End If
                        End If
                        If FloorE <> MyFloor Then
                            If FloorE <> 2 Or allowContact Then
                                allClear = True
                            End If
                        End If
ClearChecked:
                        If Not allClear Then
                            IsPolygonEar = False
                            Exit Function
                        End If
                    End If
                End If
            End If
        Next v

        IsPolygonEar = True
    End Function


    ''' <summary>
    ''' Classifies a point against a line from LineEquationFromPoints: 2 when exactly on it, 1 when
    ''' below it (or left of a vertical line), and 3 when above it (or right of it). The comparisons
    ''' are exact, with no tolerance.
    ''' </summary>
    Public Function CompareCoordToLine(ByVal myEq() As Single, ByVal myX As Single, ByVal myY As Single) As Long
        If myEq(2) = 1 Then
            If myX = myEq(0) Then
                CompareCoordToLine = 2
            ElseIf myX < myEq(0) Then
                CompareCoordToLine = 1
            Else
                CompareCoordToLine = 3
            End If
            Exit Function
        End If

        If myEq(0) * myX + myEq(1) = myY Then
            CompareCoordToLine = 2
        ElseIf myEq(0) * myX + myEq(1) > myY Then
            CompareCoordToLine = 1
        Else
            CompareCoordToLine = 3
        End If

    End Function


    ''' <summary>
    ''' Returns {slope, intercept, 0} for a sloped or level line, or {x, 0, 1} for a vertical one;
    ''' element 2 tells callers which form they have. Example: (1,0) and (0,1) give {-1, 1, 0}, and
    ''' (2,0) and (2,5) give {2, 0, 1}.
    ''' </summary>
    Public Function LineEquationFromPoints(ByVal v1() As Single, ByVal v2() As Single) As Single()
        Dim mpy As Single
        Dim mpx As Single
        Dim MyVar(0 To 2) As Single
        mpy = v2(1) - v1(1)
        mpx = v2(0) - v1(0)
        If mpx = 0 Then
            MyVar(2) = 1
            MyVar(0) = v1(0)
            MyVar(1) = 0
            LineEquationFromPoints = MyVar
            Exit Function
        End If
        MyVar(2) = 0

        If mpy = 0 Then
            MyVar(0) = 0

        Else
            MyVar(0) = mpy / mpx
        End If
        MyVar(1) = v1(1) - MyVar(0) * v1(0)
        LineEquationFromPoints = MyVar
    End Function

    ''' <summary>
    ''' Reverses the vertex order of myVH in place through a temporary array, so A, B, C becomes C,
    ''' B, A and the winding runs the other way.
    ''' </summary>
    Sub ReverseVertices(ByRef myVH As clsIDFVertexHolder)
        Dim v As Long
        Dim VertBase As Long
        VertBase = myVH.NumVerts - 1
        Dim DummyVertexHolder(0 To VertBase, 0 To 2) As Single
        For v = 0 To VertBase
            DummyVertexHolder(v, 0) = myVH.Coord(VertBase - v, 0)
            DummyVertexHolder(v, 1) = myVH.Coord(VertBase - v, 1)
            DummyVertexHolder(v, 2) = myVH.Coord(VertBase - v, 2)
        Next v

        For v = 0 To VertBase
            myVH.Coord(v, 0) = DummyVertexHolder(v, 0)
            myVH.Coord(v, 1) = DummyVertexHolder(v, 1)
            myVH.Coord(v, 2) = DummyVertexHolder(v, 2)
        Next v
    End Sub


    ''' <summary>
    ''' Length of (s1, s2); the power is taken in Double and narrowed to Single.
    ''' </summary>
    Public Function Hypot(ByVal s1 As Single, ByVal s2 As Single) As Single
        Hypot = CSng((s1 * s1 + s2 * s2) ^ 0.5)
    End Function

    ''' <summary>
    ''' Length of (s1, s2, s3), used for edge lengths and for the size of the normal.
    ''' </summary>
    Public Function Hypot(ByVal s1 As Single, ByVal s2 As Single, ByVal s3 As Single) As Single
        Hypot = CSng((s1 * s1 + s2 * s2 + s3 * s3) ^ 0.5)
    End Function

    ''' <summary>
    ''' Determinant of the 3x3 matrix whose columns are the coordinates of vertices startIndex,
    ''' startIndex + 1 and startIndex + 2, equal to their scalar triple product; startIndex + 2 must
    ''' be a valid vertex. Example: (1,0,0), (0,1,0) and (0,0,1) give 1.
    ''' </summary>
    Public Function Determ3(ByVal myVH As clsIDFVertexHolder, ByVal startIndex As Long) As Single
        Dim A As Single
        Dim B As Single
        Dim C As Single
        Dim D As Single
        Dim E As Single
        Dim F As Single
        Dim G As Single
        Dim H As Single
        Dim i As Single
        A = myVH.Coord(startIndex, 0)
        B = myVH.Coord(startIndex + 1, 0)
        C = myVH.Coord(startIndex + 2, 0)
        D = myVH.Coord(startIndex, 1)
        E = myVH.Coord(startIndex + 1, 1)
        F = myVH.Coord(startIndex + 2, 1)
        G = myVH.Coord(startIndex, 2)
        H = myVH.Coord(startIndex + 1, 2)
        i = myVH.Coord(startIndex + 2, 2)

        Determ3 = A * E * i + C * D * H + B * F * G - (C * E * G + A * F * H + B * D * i)

    End Function


End Module
