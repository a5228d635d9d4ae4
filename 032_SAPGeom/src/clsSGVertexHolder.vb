Partial Public Class clsSGVertexHolder
    'Vertices are in an array called Vert(), and the number of vertices is NumVerts
    Private myNumVerts As Long
    Private myReportedName As String
    Private myVert(,) As Single 'enter 0 or 1 or 2 here, and 0 thru numverts-1 here
    Private my2DPoly As New clsFlatPolygon
    'I can enforce a 2D only mode with this one
    Default Public Property Coord(VIndex As Long, DIndex As Long) As Single
        Get
            ' Callers pass the vertex first and the axis second, while storage is axis first,
            ' because ReDim Preserve can only resize the last dimension.
            Coord = myVert(DIndex, VIndex)
        End Get
        Set(value As Single)
            ' Writing past the end grows the array up to that index, and any skipped vertices read
            ' 0. Writing inside the array never shrinks it.
            If VIndex >= NumVerts Then
                'Must expand the array
                ReDim Preserve myVert(2, VIndex)
                NumVerts = VIndex + 1
            End If
            myVert(DIndex, VIndex) = value
            ' NaN is reported but still stored.
            If value.ToString = "NaN" Then DBGVITAL("WHAT?")
        End Set
    End Property

    Public Property NumVerts As Long
        Get
            NumVerts = myNumVerts
        End Get
        Set(value As Long)
            myNumVerts = value
        End Set
    End Property

    Public Property ReportedName As String
        Get
            ReportedName = myReportedName
        End Get
        Set(value As String)
            myReportedName = value
        End Set
    End Property

    Public Property TwoDPoly As clsFlatPolygon
        Get
            TwoDPoly = my2DPoly
        End Get
        Set(value As clsFlatPolygon)
            my2DPoly = value
        End Set
    End Property
    Public ReadOnly Property AllowColocation As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Moves every pair of vertices closer than power to their shared midpoint, so both end up
    ''' exactly equal, which HasColocation and SplitVHJoint rely on. Pairs within 0.0001 count as
    ''' already joined, which lets the repeat stop. Example: with power 0.06, x values 1.00 and 1.04
    ''' both become 1.02. The vertex count is unchanged.
    ''' </summary>
    Public Sub Magnetise(power As Single)
        'Find any vertices within tolerance of each other, and join them
        Dim lend, j, k As Long
        lend = NumVerts - 1
        Dim pn, py, pz As Single
        Dim repeat As Boolean
        repeat = False
        ' A move can bring a midpoint within range of a third vertex, so the whole scan repeats
        ' until a pass moves nothing.
        Do
            repeat = False
            For j = 0 To lend
                For k = j + 1 To lend
                    Dim sep As Single = Separation(j, k)
                    If sep < power AndAlso sep > 0.0001 Then 'too close, join them
                        pn = 0.5 * (myVert(0, k) + myVert(0, j))
                        py = 0.5 * (myVert(1, k) + myVert(1, j))
                        pz = 0.5 * (myVert(2, k) + myVert(2, j))
                        myVert(0, k) = pn
                        myVert(1, k) = py
                        myVert(2, k) = pz
                        myVert(0, j) = pn
                        myVert(1, j) = py
                        myVert(2, j) = pz
                        repeat = True
                    End If
                Next
            Next
        Loop Until repeat = False
    End Sub
    ''' <summary>
    ''' Later vertices shift down one place and the last slot is trimmed. An index past the end
    ''' leaves the loop empty yet still removes the last vertex; AllowScrolling turns such an index
    ''' into 0 instead.
    ''' </summary>
    Public Sub DropVertex(VIndex As Long, Optional AllowScrolling As Boolean = False)
        'drop any one vertex
        If AllowScrolling AndAlso VIndex > NumVerts - 1 Then VIndex = 0 'dodgy workaround to minimise defect effects
        Dim j As Long
        For j = VIndex To NumVerts - 2
            myVert(0, j) = myVert(0, j + 1)
            myVert(1, j) = myVert(1, j + 1)
            myVert(2, j) = myVert(2, j + 1)
        Next
        ReDim Preserve myVert(2, NumVerts - 2)
        NumVerts = NumVerts - 1
    End Sub
    ''' <summary>
    ''' Walks each run of three consecutive vertices, wrapping at the end. lend tracks the count
    ''' locally because DropVertex lowers NumVerts. Stops once fewer than 2 vertices remain.
    ''' </summary>
    Public Sub PurgeRedundant(Optional ignoreReversal As Boolean = False, Optional zeal As Single = 0.0001, Optional spikeZeal As Single = 0.01)
        'Identify redundant vertices in a polygon (where the edges on either side are parallel) and remove them.
        Dim lend, j As Long
        Dim ax, ay, az, bx, by, bz, mg As Single
        lend = NumVerts
        j = 0
        Do Until j >= lend
            If lend < 2 Then Exit Sub
            Dim idx As Long = j
            Dim adx As Long = j + 1
            If adx >= lend Then adx -= lend
            Dim cdx As Long = j + 2
            If cdx >= lend Then cdx -= lend
            ax = myVert(0, adx) - myVert(0, idx)
            ay = myVert(1, adx) - myVert(1, idx)
            az = myVert(2, adx) - myVert(2, idx)
            ' Edges are scaled by their largest absolute component, not by their length, so
            ' parallel edges give equal components. Example: (2,0,0) and (0.5,0,0) both become
            ' (1,0,0), so the middle vertex is dropped.
            mg = Math.Max(Math.Max(Math.Abs(ax), Math.Abs(ay)), Math.Abs(az))
            ' Coincidence uses a fixed 0.001, independent of zeal.
            If mg < 0.001 Then
                'vertices are coincident - drop them
                DropVertex(adx)
                lend -= 1
                ' Stepping back two places makes the triple that now spans the gap get tested
                ' again.
                If j > 0 Then j -= 1
                If j > 0 Then j -= 1
                Continue Do
            Else
                ax /= mg
                ay /= mg
                az /= mg
            End If
            bx = myVert(0, cdx) - myVert(0, adx)
            by = myVert(1, cdx) - myVert(1, adx)
            bz = myVert(2, cdx) - myVert(2, adx)
            mg = Math.Max(Math.Max(Math.Abs(bx), Math.Abs(by)), Math.Abs(bz))
            If mg < 0.001 Then
                'vertices are coincident - drop them
                DropVertex(cdx)
                lend -= 1
                If j > 0 Then j -= 1
                If j > 0 Then j -= 1
                Continue Do
            Else
                bx /= mg
                by /= mg
                bz /= mg
            End If
            If IsWithin(zeal, ax, bx) AndAlso IsWithin(zeal, ay, by) AndAlso IsWithin(zeal, az, bz) Then
                'Redundant vertex found - drop it
                DropVertex(adx)
                lend -= 1
                If j > 0 Then j -= 1
                If j > 0 Then j -= 1
            ElseIf ignoreReversal = False AndAlso IsWithin(spikeZeal, ax, -bx) AndAlso IsWithin(spikeZeal, ay, -by) AndAlso IsWithin(spikeZeal, az, -bz) Then
                'drop the middle one
                DropVertex(adx)
                lend -= 1
                If j > 0 Then j -= 1
                If j > 0 Then j -= 1
            Else
                j += 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' The vertex is placed Distance from the preceding vertex along the original edge direction,
    ''' so the preceding edge ends up exactly Distance long. Example: preceding (0,0,0), vertex
    ''' (4,0,0) and Distance 1 give (1,0,0). Index 0 takes the last vertex as its predecessor.
    ''' </summary>
    Public Sub RelocateVertex(Index As Long, Distance As Single)
        'Move a vertex in the direction of the preceding edge.
        'Do not alter the length of the preceding edge.
        Dim cind As Long = Index - 1
        If cind < 0 Then cind += NumVerts
        Dim dind As Long = Index
        If dind < 0 Then dind += NumVerts
        Dim x1, y1, z1, x2, y2, z2, nx, ny, nz As Single
        x1 = myVert(0, cind)
        y1 = myVert(1, cind)
        z1 = myVert(2, cind)
        'edge proper
        x2 = myVert(0, dind) - x1
        y2 = myVert(1, dind) - y1
        z2 = myVert(2, dind) - z1
        '...length...
        Dim length As Single
        length = Hypot(x2, y2, z2)
        ' A zero-length edge has no direction, so the vertex is placed on its predecessor.
        If length = 0 Then
            'points overlay
            nx = x1
            ny = y1
            nz = z1
        Else
            'Do it. Scale the edge proper by the reduction factor
            nx = x1 + x2 * (Distance / length)
            ny = y1 + y2 * (Distance / length)
            nz = z1 + z2 * (Distance / length)
        End If
        myVert(0, dind) = nx
        myVert(1, dind) = ny
        myVert(2, dind) = nz
    End Sub
    Public Function RemotestPoint() As Long
        'Find the point that is most remote from any other, by the following algorithm:
        '   For each point
        '       Find the lesser of the two separations from preceding and following points
        '   Record the point with the largest value of this lesser separation
        Dim j As Long = NumVerts - 1
        Dim a, b As Long
        Dim sep1, sep2, lesserSep, greaterSep As Single
        greaterSep = -9999999
        ' -10 is returned when there are no vertices. The strict comparison below keeps the
        ' earliest vertex on ties.
        RemotestPoint = -10
        For k = 0 To j
            a = k - 1
            If a < 0 Then a = j
            b = k + 1
            If b > j Then b = 0
            sep1 = Separation(a, k)
            sep2 = Separation(b, k)
            lesserSep = Math.Min(sep1, sep2)
            If lesserSep > greaterSep Then
                greaterSep = lesserSep
                RemotestPoint = k
            End If
        Next
    End Function
    ''' <summary>
    ''' Uses Heron's formula on the three side lengths. Collinear points give zero; for example,
    ''' sides 1, 1 and 2 give s 2 and radicand 0. When the radicand is exactly zero yet all sides
    ''' agree within 0.0001, s*s*0.25*1.73205 is returned instead.
    ''' </summary>
    Public Function AreaVertexTriangle(v1 As Long, v2 As Long, v3 As Long) As Single
        'Find the area of the triangle represented by three vertices
        Dim a, b, c, s, radicand As Single
        a = Separation(v1, v2)
        b = Separation(v2, v3)
        c = Separation(v3, v1)
        s = (a + b + c) / 2
        radicand = s * (s - a) * (s - b) * (s - c)
        If radicand = 0 Then
            'Might be a linear triangle
            If IsWithin(0.0001, a, b) AndAlso IsWithin(0.0001, b, c) Then
                'linear triangle!
                radicand = s * s * 0.25 * 1.73205
                AreaVertexTriangle = radicand
            Else
                AreaVertexTriangle = 0
            End If
        Else
            'work out the square root of the radicand now
            radicand = Math.Sqrt(Math.Max(radicand, 0))
            AreaVertexTriangle = radicand
        End If
    End Function
    ''' <summary>
    ''' Returns the vertex whose triangle with its two neighbours has the largest area. Earlier
    ''' vertices win ties, and -10 comes back when there are no vertices.
    ''' </summary>
    Public Function TipLargestTriangle() As Long
        '(a) Find the polygon "tip" most remote from any other, by the method described above. If this test returns a value that can be trusted,
        '(b) test the areas of the triangles formed from this candidate vertex, together with ones preceding and following. If either or both of the new triangles
        '    has aggregate area larger than that of the first triangle, then tip at the vertex which describes the triangle with the largest area
        Dim j As Long = NumVerts - 1
        Dim a, b As Long
        Dim area1, greaterArea As Single
        greaterArea = -9999999
        TipLargestTriangle = -10
        For k = 0 To j
            a = k - 1
            If a < 0 Then a = j
            b = k + 1
            If b > j Then b = 0
            area1 = AreaVertexTriangle(a, k, b)
            If area1 > greaterArea Then
                greaterArea = area1
                TipLargestTriangle = k
            End If
        Next
    End Function
    Public Function Separation(Ind1 As Long, Ind2 As Long) As Single
        'Simple function to find the separation between two vertices
        Dim dx, dy, dz As Single
        dx = myVert(0, Ind1) - myVert(0, Ind2)
        dy = myVert(1, Ind1) - myVert(1, Ind2)
        dz = myVert(2, Ind1) - myVert(2, Ind2)
        Return Hypot(dx, dy, dz)
    End Function
    ''' <summary>
    ''' Moves the vertex Distance along the edge toward the next vertex when Forwards, otherwise
    ''' toward the previous one, wrapping at both ends.
    ''' </summary>
    Public Sub Retract(Index As Long, Forwards As Boolean, Distance As Single)
        'Retract a vertex a set distance away, in a direction opposite to one of the edges
        Dim j As Long
        If Forwards Then
            j = Index + 1
            If j = NumVerts Then j = 0
        Else
            j = Index - 1
            If j = -1 Then j = NumVerts - 1
        End If
        Dim dx, dy, dz, len As Single
        dx = myVert(0, j) - myVert(0, Index)
        dy = myVert(1, j) - myVert(1, Index)
        dz = myVert(2, j) - myVert(2, Index)
        len = Hypot(dx, dy, dz)
        ' A zero-length edge has no direction, so the vertex is left where it is.
        If len = 0 Then Exit Sub
        dx *= (Distance / len)
        dy *= (Distance / len)
        dz *= (Distance / len)
        Dim useDX As Boolean = True
        Dim startX, startY, startZ As Single
        startX = myVert(0, Index)
        startY = myVert(1, Index)
        startZ = myVert(2, Index)
        ' At large coordinates a small step can be lost to Single rounding and leave the vertex
        ' unchanged. The step is then grown by half and applied again until the position changes.
        Do Until useDX = False
            useDX = False
            myVert(0, Index) += dx
            myVert(1, Index) += dy
            myVert(2, Index) += dz
            If myVert(0, Index) = startX AndAlso myVert(1, Index) = startY AndAlso myVert(2, Index) = startZ Then
                DBGMSG("Stronger retraction needed")
                useDX = True
                dx *= 1.5
                dy *= 1.5
                dz *= 1.5
            End If
        Loop
    End Sub
    Public Sub InsertVertex(Index As Long, xval As Single, yval As Single, zval As Single)
        ' Inserts before the vertex currently at Index, shifting it and later ones up; an Index
        ' equal to NumVerts appends.
        ReDim Preserve myVert(2, NumVerts)
        Dim j As Long = NumVerts
        NumVerts += 1
        For k = j To Index + 1 Step -1
            myVert(0, k) = myVert(0, k - 1)
            myVert(1, k) = myVert(1, k - 1)
            myVert(2, k) = myVert(2, k - 1)
        Next
        myVert(0, Index) = xval
        myVert(1, Index) = yval
        myVert(2, Index) = zval
    End Sub
    ''' <summary>
    ''' Finds two distinct vertices within tolerance of each other whose outer neighbours, before
    ''' step1 and after step2, also coincide: a narrow slit where the outline goes in and back out.
    ''' Each of the four vertices is moved 2 × tolerance along its edge leading away from the slit.
    ''' The vertex count is unchanged.
    ''' </summary>
    Public Sub HandleSplits(tolerance As Single)
        'Find a step that leads inwards and back out. If encountered, spank the preceding and following vertices until the step is closed.
        Dim numv As Long = NumVerts - 1
        ' Outlines with fewer than seven vertices are left untouched.
        If numv < 6 Then Exit Sub 'Too simple to split
        For step1 = 0 To numv
            'Test a step that might be closed up
            Dim StepPrev As Long = step1 - 1
            If StepPrev < 0 Then StepPrev = numv
            For step2 = 0 To numv
                If step2 <> step1 Then
                    'Found a matching part of the surface - mash a link into it
                    Dim StepNext As Long = step2 + 1
                    If StepNext > numv Then StepNext = 0
                    If IsWithin(tolerance, myVert(0, step1), myVert(0, step2)) AndAlso IsWithin(tolerance, myVert(0, step1), myVert(0, step2)) AndAlso IsWithin(tolerance, myVert(1, step1), myVert(1, step2)) AndAlso IsWithin(tolerance, myVert(2, step1), myVert(2, step2)) AndAlso IsWithin(tolerance, myVert(0, StepPrev), myVert(0, StepNext)) AndAlso IsWithin(tolerance, myVert(1, StepPrev), myVert(1, StepNext)) AndAlso IsWithin(tolerance, myVert(2, StepPrev), myVert(2, StepNext)) Then
                        Retract(StepPrev, False, tolerance * 2)
                        Retract(step1, True, tolerance * 2)
                        Retract(step2, False, tolerance * 2)
                        Retract(StepNext, True, tolerance * 2)
                    End If

                End If
            Next
        Next
    End Sub
    Public Sub CopyVH(sourceVH As clsSGVertexHolder)
        CopyVH(sourceVH, 0, 0, 0)
    End Sub
    ''' <summary>
    ''' Offsets are subtracted, so the copy is relative to the offset point. The count and name are
    ''' replaced as well.
    ''' </summary>
    Public Sub CopyVH(sourceVH As clsSGVertexHolder, offsetX As Single, offsetY As Single, offsetZ As Single)
        Dim j As Long
        myNumVerts = sourceVH.NumVerts
        myReportedName = sourceVH.ReportedName
        Dim Highest As Long = NumVerts - 1
        ReDim Preserve myVert(2, Highest)
        For j = 0 To Highest
            myVert(0, j) = sourceVH.Coord(j, 0) - offsetX
            myVert(1, j) = sourceVH.Coord(j, 1) - offsetY
            myVert(2, j) = sourceVH.Coord(j, 2) - offsetZ
        Next
    End Sub
    ''' <summary>
    ''' Reads until GetPoint returns Nothing, growing the array by one for each point.
    ''' </summary>
    Public Sub CopyTBDPoly(sourcePoly As TBD.Polygon)
        Dim idx As Long
        Dim tp As TBD.TasPoint
        Do Until sourcePoly.GetPoint(idx) Is Nothing
            ReDim Preserve myVert(2, idx)
            tp = sourcePoly.GetPoint(idx)
            myVert(0, idx) = tp.x
            myVert(1, idx) = tp.y
            myVert(2, idx) = tp.z
            idx += 1
        Loop
        NumVerts = idx
    End Sub
    ''' <summary>
    ''' Vertices are compared in order, so the same outline starting at another vertex, or reversed,
    ''' does not match.
    ''' </summary>
    Public Function MatchesVH(otherVH As clsSGVertexHolder, tolerance As Single) As Boolean
        If NumVerts <> otherVH.NumVerts Then Return False
        For j = 0 To NumVerts - 1
            If IsWithin(tolerance, myVert(0, j), otherVH.Coord(j, 0)) = False Then Return False
            If IsWithin(tolerance, myVert(1, j), otherVH.Coord(j, 1)) = False Then Return False
            If IsWithin(tolerance, myVert(2, j), otherVH.Coord(j, 2)) = False Then Return False
        Next
        Return True
    End Function
    Public Sub PrintCoords(Index As Long, ByRef x As Single, ByRef y As Single, ByRef z As Single)
        x = Coord(Index, 0)
        y = Coord(Index, 1)
        z = Coord(Index, 2)
    End Sub
    Public Function Height() As Single
        'Find highest and lowest points
        Dim highest, lowest As Single
        ' With no vertices the sentinels come back and Height gives -199998. Coordinates beyond
        ' ±99999 are not seen; the same holds for the Max and Min functions below.
        highest = -99999
        lowest = 99999
        For j = 0 To NumVerts - 1
            If myVert(2, j) > highest Then highest = myVert(2, j)
            If myVert(2, j) < lowest Then lowest = myVert(2, j)
        Next
        Return highest - lowest 'equals max possible height - min possible height
    End Function
    Public Function MaxX() As Single
        'find highest and lowest values of x, y and z
        Dim hx As Single
        hx = -99999
        For j = 0 To NumVerts - 1
            If myVert(0, j) > hx Then hx = myVert(0, j)
        Next
        Return hx
    End Function
    Public Function MinX() As Single
        Dim lx As Single
        lx = 99999
        For j = 0 To NumVerts - 1
            If myVert(0, j) < lx Then lx = myVert(0, j)
        Next
        Return lx
    End Function
    Public Function MaxY() As Single
        'find highest and lowest values of x, y and z
        Dim hy As Single
        hy = -99999
        For j = 0 To NumVerts - 1
            If myVert(1, j) > hy Then hy = myVert(1, j)
        Next
        Return hy
    End Function
    Public Function MinY() As Single
        Dim ly As Single
        ly = 99999
        For j = 0 To NumVerts - 1
            If myVert(1, j) < ly Then ly = myVert(1, j)
        Next
        Return ly
    End Function
    Public Function MaxZ() As Single
        'find highest and lowest values of x, y and z
        Dim hz As Single
        hz = -99999
        For j = 0 To NumVerts - 1
            If myVert(2, j) > hz Then hz = myVert(2, j)
        Next
        Return hz
    End Function
    Public Function MinZ() As Single
        Dim lz As Single
        lz = 99999
        For j = 0 To NumVerts - 1
            If myVert(2, j) < lz Then lz = myVert(2, j)
        Next
        Return lz
    End Function
    Public Function LongestEdge() As Single
        'Find length of the longest straight boundary line (lazy method - might find a vertex twice)
        Dim sep As Single
        ' Starts from the closing edge between the last vertex and the first, and needs at least
        ' one vertex.
        sep = Separation(NumVerts - 1, 0)
        For j As Integer = 1 To NumVerts - 1
            If Separation(j, j - 1) > sep Then sep = Separation(j, j - 1)
        Next
        Return sep
    End Function
    Public Function PointFromVH(Index As Integer) As Single()
        Return New Single() _
            {Coord(Index, 0), Coord(Index, 1), Coord(Index, 2)}
    End Function
    Public Sub Assimilate(otherVH As clsSGVertexHolder, startthis As Single, startother As Single)
        'Add the vertices from otherVH to this polygon
        'startthis is the position on this polygon adjacent
        'to which the new vertices will be added, startother is the same for otherVH
        'Algorithm:
        '   o Find out a perimeter point and the preceding and following points on both polygons (the shared edges).
        '   o Examine the preceding and following points to establish whether the second polygon should have fewer, more, or the same number of points. Note the adjacent
        '     point not in common, and the other point that will not be referred to again
        '   o Find out if these points are in smooth curvature to each other - if not, swap one unbalancedly by one vertex, and re-examine the polygons
        '   o Use vertices after start of join
        '   o Remove duplicate vertices between end of this polygon and start of other
        '   o Remove duplicate vertices between end of other polygon and start of this
        Const magpow = 0.06
        Const zeal = 0.01
        Dim partA, partB, partPrev, partNext As Integer
        'partA and partPrev (and partPrev -1) are points on this VH
        'partB and partNext (and partPrev +1) are points on otherVH
        Dim numThis As Integer = NumVerts
        Dim numOther As Integer = otherVH.NumVerts
        '======================================================
        partA = startthis
        ' partPrev starts one after partA on this polygon, and partNext one after partB on
        ' otherVH, both wrapping.
        partPrev = startthis + 1
        If partPrev = numThis Then partPrev = 0
        partB = startother
        partNext = startother + 1
        If partNext = numOther Then partNext = 0
        Dim notClosed As Boolean = True
        Dim myScratch, otherScratch As Integer
        ' Each pass moves at most one pair of pointers by one vertex. It does so when a
        ' neighbouring point on this polygon lies within 0.1 of the point opposite it on otherVH.
        ' The loop repeats until a pass moves nothing.
        Do
            ' Both pointer pairs meeting means every vertex of both outlines has been matched,
            ' leaving nothing to join.
            If partNext = partB AndAlso partA = partPrev Then
                ErrorAndExit("Failed to merge surfaces.")
            End If
            If partNext = partB Then
                'No more points available in this surface
                Exit Do
            End If
            If partA = partPrev Then
                'No more points available in the other surface
                Exit Do
            End If
            notClosed = False
            myScratch = partA - 1
            If myScratch < 0 Then myScratch = numThis - 1
            If PointIsWithin3D(0.1, PointFromVH(myScratch), otherVH.PointFromVH(partNext)) Then
                'A is too far back
                notClosed = True
                partA = myScratch
            Else
                myScratch = partPrev + 1
                If myScratch = numThis Then myScratch = 0
                If PointIsWithin3D(0.1, PointFromVH(myScratch), otherVH.PointFromVH(partB)) Then
                    'PrevB is too far back
                    notClosed = True
                    partPrev = myScratch
                Else
                    otherScratch = partB - 1
                    If otherScratch < 0 Then otherScratch = numOther - 1
                    If PointIsWithin3D(0.1, PointFromVH(partPrev), otherVH.PointFromVH(otherScratch)) Then
                        'B is too far forward
                        notClosed = True
                        partB = otherScratch
                    Else
                        otherScratch = partNext + 1
                        If otherScratch = numOther Then otherScratch = 0
                        If PointIsWithin3D(0.1, PointFromVH(partA), otherVH.PointFromVH(otherScratch)) Then
                            'NextB is too far forward
                            notClosed = True
                            partNext = otherScratch
                        Else
                            myScratch = partA - 1
                            If myScratch < 0 Then myScratch = numThis - 1
                            otherScratch = partNext + 1
                            If otherScratch = numOther Then otherScratch = 0
                            If PointIsWithin3D(0.1, PointFromVH(myScratch), otherVH.PointFromVH(otherScratch)) Then
                                'Both A and B are specified atypically for crossover
                                notClosed = True
                                partA = myScratch
                                partNext = otherScratch
                            Else
                                myScratch = partPrev + 1
                                If myScratch = numThis Then myScratch = 0
                                otherScratch = partB - 1
                                If otherScratch < 0 Then otherScratch = numOther - 1
                                If PointIsWithin3D(0.1, PointFromVH(myScratch), otherVH.PointFromVH(otherScratch)) Then
                                    'Both PrevA and PrevB might need adjusting
                                    notClosed = True
                                    partPrev = myScratch
                                    partB = otherScratch
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Loop Until notClosed = False
        'actually modify this VH to include the other vertices specified
        Dim VHOut As New clsSGVertexHolder
        Dim ptr As Integer
        If partPrev <> partA Then
            If partPrev > partA Then
                For ptr = partPrev To numThis - 1
                    VHOut.AddVertex(Coord(ptr, 0), Coord(ptr, 1), Coord(ptr, 2))
                Next
                For ptr = 0 To partA
                    VHOut.AddVertex(Coord(ptr, 0), Coord(ptr, 1), Coord(ptr, 2))
                Next
            Else
                For ptr = partPrev To partA
                    VHOut.AddVertex(Coord(ptr, 0), Coord(ptr, 1), Coord(ptr, 2))
                Next
            End If
        End If
        If partNext <> partB Then
            If partNext > partB Then
                For ptr = partNext To numOther - 1
                    VHOut.AddVertex(otherVH.Coord(ptr, 0), otherVH.Coord(ptr, 1), otherVH.Coord(ptr, 2))
                Next
                For ptr = 0 To partB
                    VHOut.AddVertex(otherVH.Coord(ptr, 0), otherVH.Coord(ptr, 1), otherVH.Coord(ptr, 2))
                Next
            Else
                For ptr = partNext To partB
                    VHOut.AddVertex(otherVH.Coord(ptr, 0), otherVH.Coord(ptr, 1), otherVH.Coord(ptr, 2))
                Next
            End If
        End If
        'Done
        VHOut.Magnetise(magpow)
        VHOut.PurgeRedundant(False, zeal, zeal)
        myNumVerts = VHOut.NumVerts
        ' No Preserve is needed, since every vertex is rewritten from VHOut.
        ReDim myVert(2, myNumVerts - 1)
        For ptr = 0 To VHOut.NumVerts - 1
            AbsorbCoords(ptr, VHOut.Coord(ptr, 0), VHOut.Coord(ptr, 1), VHOut.Coord(ptr, 2))
        Next
    End Sub
    ''' <summary>
    ''' Cuts the outline at SVert2 and SVert3, which must be in ascending order. Both cut vertices
    ''' go into both pieces: subVH2 holds SVert2 through SVert3, and subVH1 holds the rest. The
    ''' piece with the smaller summed x and y extent is broken up into holes for mySurf. Its
    ''' interior vertices are then dropped from this holder.
    ''' </summary>
    Public Sub FillSeriousCrack(SVert2 As Integer, SVert3 As Integer, ByRef mySurf As clsSGSurface, MagPow As Single)
        'offsets of vertex indexes of second and third parameters must be adjusted to (SVert3+1) else wraparound
        'attempts to divide this vertex holder into two halfway along
        'Start off by dividing it at given points
        Dim Shift As Integer = -1
        Dim subVH1, subVH2 As New clsSGVertexHolder
        Dim j As Integer
        For j = 0 To NumVerts - 1
            If j = SVert2 OrElse j = SVert3 Then
                subVH2.AddVertex(Coord(j, 0), Coord(j, 1), Coord(j, 2))
                subVH1.AddVertex(Coord(j, 0), Coord(j, 1), Coord(j, 2))
            ElseIf j > SVert3 AndAlso j < SVert2 Then
                DBGVITAL("Algorithm fail")
            ElseIf j < SVert2 Then
                'part of subroom 1
                subVH1.AddVertex(Coord(j, 0), Coord(j, 1), Coord(j, 2))
            ElseIf j > SVert3 Then
                'part of subroom 1
                subVH1.AddVertex(Coord(j, 0), Coord(j, 1), Coord(j, 2))
            ElseIf j > SVert2 AndAlso j < SVert3 Then
                'part of subroom 2
                subVH2.AddVertex(Coord(j, 0), Coord(j, 1), Coord(j, 2))
            Else
                'vital algorithm failure
                DBGVITAL("Algorithm fail")
            End If
        Next
        Dim h1, w1, h2, w2 As Single
        h1 = subVH2.MaxX - subVH2.MinX
        w1 = subVH1.MaxX - subVH1.MinX
        h2 = subVH2.MaxY - subVH2.MinY
        w2 = subVH1.MaxY - subVH1.MinY
        Dim a1, a2 As Single
        a1 = h1 + h2
        a2 = w1 + w2
        Dim peeledLoop As clsSGVertexHolder = Nothing
        If a1 > a2 Then
            'The bisecting line is vertical
            'Swap the indexes
            Dim x As Integer
            x = SVert3
            SVert3 = SVert2
            SVert2 = x
            If w1 > h1 Then DBGVITAL("Algorithm fail")
            If w2 > h2 Then DBGVITAL("Algorithm fail")
            ' Each pass snaps and cleans the piece, then peels one self-touching loop off into
            ' peeledLoop. The rest is recorded as a hole when its flat area exceeds 1. A peeled loop
            ' becomes the piece for the next pass, and any piece left with fewer than 3 vertices
            ' is discarded.
            Do 'Perform the split
                If peeledLoop IsNot Nothing Then
                    subVH1 = peeledLoop
                    peeledLoop = Nothing
                End If
                subVH1.Magnetise(MagPow)
                subVH1.PurgeRedundant(False, 0.01, 0.01)
                If subVH1.NumVerts < 3 Then Exit Do
                subVH1.SplitVHJoint(peeledLoop)
                DisentangleVH(subVH1, True)
                subVH1.Magnetise(MagPow)
                subVH1.PurgeRedundant(False, 0.01, 0.01)
                If subVH1.NumVerts < 3 Then
                    If peeledLoop Is Nothing Then
                        Exit Do 'Finished
                    Else
                        Continue Do
                    End If
                End If
                If Area2DPoly(TwoDPolyFromVH(subVH1), -1) > 1 Then
                    DBGIMPORTANT("Detected and recorded a hole in a surface.")
                    mySurf.AddHoleLast(subVH1)
                End If
                If peeledLoop Is Nothing Then Exit Do 'Finished
            Loop
        Else
            'The bisecting line is horizontal or straightener
            If h1 > w1 Then DBGVITAL("Algorithm fail")
            If h2 > w2 Then DBGVITAL("Algorithm fail")
            Do 'Perform the split
                If peeledLoop IsNot Nothing Then
                    subVH2 = peeledLoop
                    peeledLoop = Nothing
                End If
                subVH2.Magnetise(MagPow)
                subVH2.PurgeRedundant(False, 0.01, 0.01)
                If subVH2.NumVerts < 3 Then Exit Do
                subVH2.SplitVHJoint(peeledLoop)
                DisentangleVH(subVH2, True)
                subVH2.Magnetise(MagPow)
                subVH2.PurgeRedundant(False, 0.01, 0.01)
                If subVH2.NumVerts < 3 Then
                    If peeledLoop Is Nothing Then
                        Exit Do 'Finished
                    Else
                        Continue Do
                    End If
                End If
                If Area2DPoly(TwoDPolyFromVH(subVH2), -1) > 1 Then
                    DBGIMPORTANT("Detected and recorded a hole in a surface.")
                    mySurf.AddHoleLast(subVH2)
                End If
                If peeledLoop Is Nothing Then Exit Do 'Finished
            Loop
        End If
        ' Counts the vertices strictly between SVert2 and SVert3, walking backwards with
        ' wraparound. Shift starts at -1 so that the final step onto SVert2 is not counted.
        ' Example: SVert2 2 and SVert3 5 give Shift 2, and index 3 is dropped twice, removing the
        ' old 3 and 4.
        Do Until SVert3 = SVert2
            If SVert3 = 0 Then
                SVert3 = NumVerts - 1
                Shift += 1
            Else
                SVert3 -= 1
                Shift += 1
            End If
        Loop
        ' Dropping always at the index after SVert2 removes consecutive vertices, because each
        ' drop shifts the next one down. In the swapped branch the run crosses the end of the
        ' array, so the index wraps to 0 once it reaches NumVerts.
        SVert2 += 1
        Do Until Shift <= 0
            If SVert2 = NumVerts Then SVert2 = 0
            DropVertex(SVert2)
            Shift -= 1
        Loop
    End Sub
    ''' <summary>
    ''' Works in x and y only. The middle vertex is dropped when the heading from A to B and the
    ''' reversed heading from B to C are under 10 apart, meaning the outline turns back on itself at
    ''' B. After a drop it steps back two places, as PurgeRedundant does.
    ''' </summary>
    Public Sub RemoveDoublingBack()
        'Find instances of one edge doubling back on itself and decimate them
        Dim lend, j As Long
        Dim ax, ay, bx, by, cx, cy, ah, bh As Single
        lend = NumVerts
        j = 0
        Do Until j >= lend
            If lend < 2 Then Exit Sub
            Dim idx As Long = j
            Dim adx As Long = j + 1
            If adx >= lend Then adx -= lend
            Dim cdx As Long = j + 2
            If cdx >= lend Then cdx -= lend
            ax = myVert(0, idx)
            ay = myVert(1, idx)
            bx = myVert(0, adx)
            by = myVert(1, adx)
            cx = myVert(0, cdx)
            cy = myVert(1, cdx)
            'AB, BC
            ah = GetLineHeading(ax, ay, bx, by)
            bh = GetLineHeading(bx, by, cx, cy)
            bh += 180
            If bh > 360 Then bh -= 360
            If AngleDifference(ah, bh) < 10 Then
                DropVertex(adx)
                lend -= 1
                If j > 0 Then j -= 1
                If j > 0 Then j -= 1
            Else
                j += 1
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Uses exact equality with no tolerance, so near points only count once Magnetise has snapped
    ''' them to one value.
    ''' </summary>
    Public Function HasColocation() As Boolean
        Dim vertCount As Long = NumVerts
        Dim j As Long = 0
        Dim k As Long = 0
        While j < vertCount
            k = j + 1
            While k < vertCount
                If myVert(0, j) = myVert(0, k) AndAlso myVert(1, j) = myVert(1, k) AndAlso myVert(2, j) = myVert(2, k) Then
                    Return True
                End If
                k += 1
            End While
            j += 1
        End While
        Return False
    End Function
    ''' <summary>
    ''' Cuts at the first exactly repeated vertex pair j &lt; k that GoodSplit accepts, giving the
    ''' loop from j to k and the remainder, both keeping the shared point. This holder keeps a half
    ''' with no repeated vertex, and the other half goes out through otherVH for further splitting.
    ''' otherVH is Nothing when there was nothing to split.
    ''' </summary>
    Public Sub SplitVHJoint(ByRef otherVH As clsSGVertexHolder)
        If HasColocation() = False Then
            otherVH = Nothing
            Exit Sub
        End If
        Dim vertCount As Long = NumVerts
        Dim j As Long = 0
        Dim k As Long = 0
        Dim thisVH, thatVH As clsSGVertexHolder
        While j < vertCount
            k = j + 1
            While k < vertCount
                If myVert(0, j) = myVert(0, k) AndAlso myVert(1, j) = myVert(1, k) AndAlso myVert(2, j) = myVert(2, k) Then
                    If GoodSplit(j, k) Then
                        thisVH = New clsSGVertexHolder
                        thatVH = New clsSGVertexHolder
                        For idx = 0 To vertCount - 1
                            If idx >= j AndAlso idx <= k Then thisVH.AddVertex(myVert(0, idx), myVert(1, idx), myVert(2, idx))
                            If idx <= j OrElse idx >= k Then thatVH.AddVertex(myVert(0, idx), myVert(1, idx), myVert(2, idx))
                        Next
                        thisVH.PurgeRedundant(False, 0.0001)
                        thatVH.PurgeRedundant(False, 0.0001)
                        If thisVH.HasColocation() Then
                            otherVH = thisVH
                            CopyVH(thatVH)
                        Else
                            otherVH = thatVH
                            CopyVH(thisVH)
                        End If
                        Exit Sub
                    End If
                End If
                k += 1
            End While
            j += 1
        End While
        ' Reached only when repeats exist but every cut leaves both halves with repeats.
        ErrorAndExit("Failed to analyse polygon.")
    End Sub
    ''' <summary>
    ''' Accepts a cut unless both halves still contain a repeated vertex after cleaning, so each
    ''' accepted cut leaves at least one half untangled.
    ''' </summary>
    Public Function GoodSplit(Ind1 As Integer, Ind2 As Integer) As Boolean
        Dim vh1, vh2 As New clsSGVertexHolder
        Dim vertCount As Long = NumVerts
        Dim idx As Long
        For idx = 0 To vertCount - 1
            If idx >= Ind1 AndAlso idx <= Ind2 Then vh1.AddVertex(myVert(0, idx), myVert(1, idx), myVert(2, idx))
            If idx <= Ind1 OrElse idx >= Ind2 Then vh2.AddVertex(myVert(0, idx), myVert(1, idx), myVert(2, idx))
        Next
        vh1.PurgeRedundant(False, 0.0001)
        vh2.PurgeRedundant(False, 0.0001)
        If vh1.HasColocation AndAlso vh2.HasColocation Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Orientation is in degrees. Only exact values of 0, 90, 180 and 270 snap a coordinate to the
    ''' middle of its range. Returns early when the x or y extent is zero.
    ''' </summary>
    Public Sub SmoothOutWallVH(Orientation As Single)
        Dim j As Integer
        Dim limit As Integer = NumVerts - 1
        Dim hiX, loX, hiY, loY As Single
        hiX = MaxX()
        loX = MinX()
        hiY = MaxY()
        loY = MinY()
        If hiY = loY OrElse hiX = loX Then Exit Sub
        Dim slope As Single = (hiY - loY) / (hiX - loX)
        Dim v2 As Single
        If Orientation = 0 OrElse Orientation = 180 Then
            'Wall itself has 0 slope; set all ys equal avg
            v2 = 0.5 * (hiY + loY)
            For j = 0 To limit
                AbsorbCoords(j, Coord(j, 0), v2, Coord(j, 2))
            Next
        ElseIf Orientation = 90 OrElse Orientation = 270 Then
            'Wall itself has infinite slope
            v2 = 0.5 * (hiX + loX)
            For j = 0 To limit
                AbsorbCoords(j, v2, Coord(j, 1), Coord(j, 2))
            Next
        Else
            'Wall has a lateral slope
            If Orientation > 180 AndAlso Orientation < 270 OrElse (Orientation > 0 AndAlso Orientation < 90) Then
                'slope is going left
                slope = -slope
                loX = hiX 'simple way to set
            Else
                'slope is going right
            End If
            Dim basept, proscpt, proscse, proscroll As Single
            For j = 0 To limit
                basept = Coord(j, 1)
                proscpt = slope * (Coord(j, 0) - loX) + loY
                ' y moves halfway toward the line, and x is then set on the line at that y.
                ' Example: box x 0–10 and y 0–5, rising, vertex (4, 3): the line gives 2, y
                ' becomes 2.5 and x becomes 5. Moves over 0.3 in either axis are reported.
                If basept <> proscpt Then
                    'Nudge this vertex
                    proscroll = 0.5 * (basept + proscpt)
                    proscse = ((proscroll) - loY) / slope + loX
                    If Math.Abs(proscroll - Coord(j, 1)) > 0.3 Then DBGIMPORTANT("Wonky wall")
                    If Math.Abs(proscse - Coord(j, 0)) > 0.3 Then DBGIMPORTANT("Wonky wall")
                    AbsorbCoords(j, proscse, proscroll, Coord(j, 2))
                End If
            Next
        End If
    End Sub
End Class
