' Holds a polygon as a closed loop of 3D vertices, where the last vertex joins back to the first.
' Callers write coordinates through the default Coord property, which grows the storage on demand.
' DropVertex and InsertVertex shift entries so the vertices stay contiguous from index 0.
' Separation is the distance step behind the area, side-length and triangle routines.
' PurgeRedundant and HandleSplits edit the loop in place, and HandleSplits moves vertices through
' Retract. NumVerts must equal the array's vertex count, because every wrap-around calculation
' uses it.
Imports System.Math

Public Class clsIDFVertexHolder

    Private myNumVerts As Long
    Private myReportedName As String
    ''' <summary>
    ''' Indexed as (dimension 0..2 for X, Y, Z; vertex). The vertex index is last because ReDim
    ''' Preserve can only resize the last dimension.
    ''' </summary>
    Private myVert(,) As Single

    ''' <summary>
    ''' The argument order is (vertex, dimension), which is the reverse of the storage order.
    ''' Reading a vertex beyond the array raises an index exception, while writing one grows the
    ''' array.
    ''' </summary>
    Default Public Property Coord(VIndex As Long, DIndex As Long) As Single
        Get
            Return myVert(DIndex, VIndex)
        End Get
        Set(VertValue As Single)
            ' Writing vertex 5 when NumVerts is 2 resizes the array to six vertices and sets
            ' NumVerts to 6. Vertices 2 to 4 are then left at 0.
            If VIndex >= NumVerts Then
                ReDim Preserve myVert(2, VIndex)
                NumVerts = VIndex + 1
            End If

            myVert(DIndex, VIndex) = VertValue

        End Set
    End Property

    Public Property XCoord(VIndex As Long) As Single
        Get
            Return Coord(VIndex, 0)
        End Get
        Set(value As Single)
            Coord(VIndex, 0) = value
        End Set
    End Property

    Public Property YCoord(VIndex As Long) As Single
        Get
            Return Coord(VIndex, 1)
        End Get
        Set(value As Single)
            Coord(VIndex, 1) = value
        End Set
    End Property

    Public Property ZCoord(VIndex As Long) As Single
        Get
            Return Coord(VIndex, 2)
        End Get
        Set(value As Single)
            Coord(VIndex, 2) = value
        End Set
    End Property

    Property NumVerts As Long
        Set(NValue As Long)
            myNumVerts = NValue

        End Set
        Get
            Return myNumVerts

        End Get
    End Property

    Property ReportedName As String
        Set(myValue As String)
            myReportedName = myValue


        End Set
        Get
            Return myReportedName
        End Get
    End Property

    ''' <summary>
    ''' Removes one vertex by moving every later vertex down one slot and then shrinking the array
    ''' by one. For example, with 4 vertices, dropping index 1 copies 2 into 1 and 3 into 2, which
    ''' leaves 3 vertices.
    ''' </summary>
    Public Sub DropVertex(VIndex As Long,
                          Optional AllowScrolling As Boolean = False)


        ' With scrolling allowed, an index past the last vertex means vertex 0, so a caller can
        ' drop "the vertex after the last" on a closed loop.
        If AllowScrolling = True AndAlso VIndex > NumVerts - 1 Then _
            VIndex = 0
        For k = VIndex To NumVerts - 2

            myVert(0, k) = myVert(0, k + 1)
            myVert(1, k) = myVert(1, k + 1)
            myVert(2, k) = myVert(2, k + 1)

        Next

        ReDim Preserve myVert(2, NumVerts - 2)
        NumVerts = NumVerts - 1
    End Sub

    ''' <summary>
    ''' Walks the loop in sets of three consecutive vertices (Ix, Ix+1, Ix+2, wrapping at the end).
    ''' It drops the middle or third vertex when an edge is shorter than tol on every axis. It also
    ''' drops the middle vertex when both edges point the same way or exactly opposite ways. The
    ''' loop ends once Ix reaches the shrinking count or fewer than two vertices remain.
    ''' </summary>
    Public Sub PurgeRedundant()

        Const tol = 1.0E-03

        Dim Ia As Long
        Dim Ib As Long
        Dim n As Long
        Dim Ix As Long
        Dim Iy As Long
        Dim Nx As Single
        Dim Ny As Single
        Dim Nz As Single
        Dim Mx As Single
        Dim My As Single
        Dim Mz As Single

        n = NumVerts
        Ix = 0

        Do While Ix < n

            If n < 2 Then Exit Do


            Ia = Ix
            Ib = Ix + 1
            If Ib >= n Then Ib = Ib - n
            Iy = Ix + 2
            If Iy >= n Then Iy = Iy - n

            Nx = myVert(0, Ib) - myVert(0, Ia)
            Ny = myVert(1, Ib) - myVert(1, Ia)
            Nz = myVert(2, Ib) - myVert(2, Ia)

            ' Each edge vector is divided by its largest absolute component, not by its length, so
            ' parallel edges give equal vectors. For example, (2,1,0) and (4,2,0) both become
            ' (1,0.5,0).
            Dim SmallNum As Single = Max(Max(Abs(Nx), Abs(Ny)), Abs(Nz))

            ' A zero-length edge means Ib duplicates Ia, so Ib is removed.
            If SmallNum < tol Then
                DropVertex(Ib)
                n = n - 1
                ' After a removal, Ix steps back by up to two places so that earlier sets of three
                ' that contained the removed vertex are checked again.
                If Ix > 0 Then Ix = Ix - 1
                If Ix > 0 Then Ix = Ix - 1
                Continue Do

            End If

            Nx = Nx / SmallNum
            Ny = Ny / SmallNum
            Nz = Nz / SmallNum

            Mx = myVert(0, Iy) - myVert(0, Ib)
            My = myVert(1, Iy) - myVert(1, Ib)
            Mz = myVert(2, Iy) - myVert(2, Ib)

            SmallNum = Max(Max(Abs(Mx), Abs(My)), Abs(Mz))

            If SmallNum < tol Then
                DropVertex(Iy)
                n = n - 1
                If Ix > 0 Then Ix = Ix - 1
                If Ix > 0 Then Ix = Ix - 1
                Continue Do
            End If


            Mx = Mx / SmallNum
            My = My / SmallNum
            Mz = Mz / SmallNum

            ' The edges continue in the same direction, so Ib lies on a straight run. For example,
            ' with (0,0,0), (1,0,0), (2,0,0), both edges become (1,0,0) and the middle vertex is
            ' dropped.
            If IsWithin(0.0001!, Nx, Mx) AndAlso
                IsWithin(0.0001!, Ny, My) AndAlso
                IsWithin(0.0001!, Nz, Mz) Then
                DropVertex(Ib)
                n = n - 1
                If Ix > 0 Then Ix = Ix - 1
                If Ix > 0 Then Ix = Ix - 1
                Continue Do
            End If


            ' The second edge doubles back along the first, which forms a spike with its tip at
            ' Ib, so the tip is removed.
            If IsWithin(0.0001!, Nx, -Mx) AndAlso
                IsWithin(0.0001!, Ny, -My) AndAlso
                IsWithin(0.0001!, Nz, -Mz) Then
                DropVertex(Ib)
                n = n - 1
                If Ix > 0 Then Ix = Ix - 1
                If Ix > 0 Then Ix = Ix - 1
                Continue Do
            End If

            Ix = Ix + 1

        Loop ' Ix


    End Sub


    ''' <summary>
    ''' Moves vertex Index along the ray from the previous vertex through it. The offset is scaled
    ''' by Distance divided by its Hypot, and index 0 wraps its "previous" vertex to the last one.
    ''' </summary>
    Public Sub RelocateVertex(Index As Long, Distance As Single)


        Dim index1 As Long
        Dim index2 As Long

        Dim x1 As Single
        Dim y1 As Single
        Dim z1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim z2 As Single
        Dim h As Single

        index1 = Index - 1
        If index1 < 0 Then index1 = index1 + NumVerts
        index2 = Index
        If index2 < 0 Then index2 = index2 + NumVerts

        x1 = myVert(0, index1)
        y1 = myVert(1, index1)
        z1 = myVert(2, index1)
        x2 = myVert(0, index2) - x1
        y2 = myVert(1, index2) - y1
        z2 = myVert(2, index2) - z1

        h = Hypot(x2, y2, z2)
        myVert(0, index2) = x1 + x2 * (Distance / h)
        myVert(1, index2) = y1 + y2 * (Distance / h)
        myVert(2, index2) = z1 + z2 * (Distance / h)

    End Sub


    ''' <summary>
    ''' Uses Heron's formula on the three vertex-to-vertex distances, with semi as the half
    ''' perimeter. For example, sides 3, 4 and 5 give semi 6, a product of 6·3·2·1 = 36, and an area
    ''' of 6.
    ''' </summary>
    Public Function AreaVertexTriangle(v1 As Long,
                                       v2 As Long,
                                       v3 As Long) As Single
        Dim l1 As Single
        Dim l2 As Single
        Dim l3 As Single
        Dim semi As Single

        l1 = Separation(v1, v2)
        l2 = Separation(v2, v3)
        l3 = Separation(v3, v1)
        semi = (l1 + l2 + l3) / 2.0!
        AreaVertexTriangle = semi * (semi - l1) * (semi - l2) * (semi - l3)
        ' A zero or negative product with three near-equal sides uses the fallback formula; any
        ' other zero or negative product returns 0.
        If AreaVertexTriangle <= 0 Then
            If IsWithin(0.0001!, l1, l2) AndAlso
               IsWithin(0.0001!, l2, l3) Then
                AreaVertexTriangle = semi * semi * 0.25 * 1.73205
            Else
                AreaVertexTriangle = 0
            End If
        Else
            AreaVertexTriangle = Sqrt(AreaVertexTriangle)
        End If

    End Function


    ''' <summary>
    ''' Returns the vertex whose triangle with its two neighbours has the largest area, and on a tie
    ''' the first such vertex wins. The start value sits below any area the area routine can return,
    ''' so vertex 0 is always taken first when at least one vertex exists.
    ''' </summary>
    Public Function TipLargestTriangle() As Long

        Dim n As Long
        Dim i As Long
        Dim ia As Long
        Dim ib As Long
        Dim TriArea As Single
        Dim LargestArea As Single

        n = NumVerts - 1
        ' This stays -10 only when there are no vertices, because the loop then never runs.
        TipLargestTriangle = -10
        LargestArea = -9999999.0!

        For i = 0 To n
            ia = i - 1
            If ia < 0 Then ia = n
            ib = i + 1
            If ib > n Then ib = 0
            TriArea = AreaVertexTriangle(ia, i, ib)
            If TriArea > LargestArea Then
                LargestArea = TriArea
                TipLargestTriangle = i
            End If
        Next

    End Function


    Public Function Separation(Ind1 As Long, Ind2 As Long) As Single

        Dim x2 As Single
        Dim y2 As Single
        Dim z2 As Single
        x2 = myVert(0, Ind1) - myVert(0, Ind2)
        y2 = myVert(1, Ind1) - myVert(1, Ind2)
        z2 = myVert(2, Ind1) - myVert(2, Ind2)

        Separation = Hypot(x2, y2, z2)

    End Function

    ''' <summary>
    ''' Moves vertex Index by Distance toward its next neighbour (Forwards) or its previous
    ''' neighbour, wrapping at the ends of the loop.
    ''' </summary>
    Public Sub Retract(PM As clsProjectManager,
                       Index As Long,
                       Forwards As Boolean,
                       Distance As Single)

        Dim x12 As Single
        Dim y12 As Single
        Dim z12 As Single
        Dim x1 As Single
        Dim y1 As Single
        Dim z1 As Single
        Dim l12 As Single
        Dim Index2 As Long
        Dim Stuck As Boolean

        If Forwards Then
            Index2 = Index + 1
            If Index2 = NumVerts Then Index2 = 0
        Else
            Index2 = Index - 1
            If Index2 = -1 Then Index2 = NumVerts - 1
        End If

        x12 = myVert(0, Index2) - myVert(0, Index)
        y12 = myVert(1, Index2) - myVert(1, Index)
        z12 = myVert(2, Index2) - myVert(2, Index)
        l12 = Hypot(x12, y12, z12)
        x12 = x12 * (Distance / l12)
        y12 = y12 * (Distance / l12)
        z12 = z12 * (Distance / l12)

        Stuck = True

        x1 = myVert(0, Index)
        y1 = myVert(1, Index)
        z1 = myVert(2, Index)

        ' If the step is too small to change a Single coordinate of this size, the vertex stays
        ' where it was. The step then grows by 1.5 times and is tried again until the position
        ' changes.
        Do While Stuck
            Stuck = False
            myVert(0, Index) = myVert(0, Index) + x12
            myVert(1, Index) = myVert(1, Index) + y12
            myVert(2, Index) = myVert(2, Index) + z12

            If myVert(0, Index) = x1 AndAlso
               myVert(1, Index) = y1 AndAlso
               myVert(2, Index) = z1 Then
                DBGMSG(PM, "Stronger retraction needed")
                Stuck = True
                x12 = (x12 * 1.5)
                y12 = y12 * 1.5
                z12 = z12 * 1.5
            End If


        Loop

    End Sub


    ''' <summary>
    ''' Grows the array by one and moves the vertices from Index onward up one slot before writing
    ''' the new point at Index. When Index equals NumVerts, nothing is shifted and the point is
    ''' appended.
    ''' </summary>
    Public Sub InsertVertex(Index As Long,
                            xval As Single,
                            yval As Single,
                            zval As Single)
        Dim Ind As Long
        Dim pos As Long

        ReDim Preserve myVert(2, NumVerts)
        pos = NumVerts
        NumVerts = NumVerts + 1

        For Ind = pos To Index + 1 Step -1
            myVert(0, Ind) = myVert(0, Ind - 1)
            myVert(1, Ind) = myVert(1, Ind - 1)
            myVert(2, Ind) = myVert(2, Ind - 1)
        Next

        myVert(0, Index) = xval
        myVert(1, Index) = yval
        myVert(2, Index) = zval

    End Sub

    ''' <summary>
    ''' Finds slits, where the loop goes out and back along the same edge. That happens when vertex
    ''' Ix coincides with vertex Iy and the vertex before Ix coincides with the vertex after Iy, all
    ''' within tolerance. The routine then pulls the four vertices apart so the two passes no longer
    ''' touch.
    ''' </summary>
    Public Sub HandleSplits(PM As clsProjectManager,
                            tolerance As Single)


        Dim i1b As Long
        Dim Ix As Long
        Dim Iy As Long
        Dim i2b As Long
        Dim n As Long

        n = NumVerts - 1

        ' Runs only when there are at least seven vertices.
        If n < 6 Then Exit Sub


        For Ix = 0 To n

            i1b = Ix - 1
            If i1b < 0 Then i1b = n

            For Iy = 0 To n
                If Iy = Ix Then Continue For

                i2b = Iy + 1
                If i2b > n Then i2b = 0
                If IsWithin(tolerance, myVert(0, Ix), myVert(0, Iy)) AndAlso
                   IsWithin(tolerance, myVert(0, Ix), myVert(0, Iy)) AndAlso
                   IsWithin(tolerance, myVert(1, Ix), myVert(1, Iy)) AndAlso
                   IsWithin(tolerance, myVert(2, Ix), myVert(2, Iy)) AndAlso
                   IsWithin(tolerance, myVert(0, i1b), myVert(0, i2b)) AndAlso
                   IsWithin(tolerance, myVert(1, i1b), myVert(1, i2b)) AndAlso
                   IsWithin(tolerance, myVert(2, i1b), myVert(2, i2b)) Then

                    ' Each of the four vertices moves 2×tolerance away from the shared edge along
                    ' its own outer neighbour edge. Later pairs are tested against these moved
                    ' coordinates.
                    Retract(PM,
                            i1b,
                            False,
                            tolerance * 2.0!)

                    Retract(PM,
                            Ix,
                            True,
                            tolerance * 2.0!)

                    Retract(PM,
                            Iy,
                            False,
                            tolerance * 2.0!)

                    Retract(PM,
                            i2b,
                            True,
                            tolerance * 2.0!)

                End If

            Next

        Next


    End Sub


    ''' <summary>
    ''' Replaces this holder's count, name and coordinates with those of sourceVH, resizing the
    ''' array to the source's vertex count.
    ''' </summary>
    Public Sub CopyVH(sourceVH As clsIDFVertexHolder)

        NumVerts = sourceVH.NumVerts
        ReportedName = sourceVH.ReportedName

        Dim ub As Long = NumVerts - 1
        ReDim Preserve myVert(2, ub)
        For k = 0 To ub
            myVert(0, k) = sourceVH.Coord(k, 0)
            myVert(1, k) = sourceVH.Coord(k, 1)
            myVert(2, k) = sourceVH.Coord(k, 2)
        Next

    End Sub

    ''' <summary>
    ''' Reads points from index 0 upward until GetPoint returns Nothing, growing the array by one
    ''' vertex per point. ReportedName is left unchanged.
    ''' </summary>
    Public Sub CopyTBDPoly(sourcePoly As TBD.Polygon)

        Dim ico As Long
        ico = 0

        Do While sourcePoly.GetPoint(ico) IsNot Nothing
            ReDim Preserve myVert(2, ico)
            Dim point As TBD.TasPoint = sourcePoly.GetPoint(ico)
            myVert(0, ico) = point.x
            myVert(1, ico) = point.y
            myVert(2, ico) = point.z

            ico = ico + 1
        Loop
        NumVerts = ico

    End Sub


    ''' <summary>
    ''' Matching needs the same count and each vertex within tolerance, axis by axis, in the same
    ''' order. The same loop starting at another vertex or running in reverse does not match.
    ''' </summary>
    Public Function MatchesVH(otherVH As clsIDFVertexHolder,
                              tolerance As Single) As Boolean

        If NumVerts <> otherVH.NumVerts Then Return False
        For i = 0 To NumVerts - 1
            If Not IsWithin(tolerance, myVert(0, i), otherVH.Coord(i, 0)) Then Return False
            If Not IsWithin(tolerance, myVert(1, i), otherVH.Coord(i, 1)) Then Return False
            If Not IsWithin(tolerance, myVert(2, i), otherVH.Coord(i, 2)) Then Return False
        Next

        Return True

    End Function

    Public Function AllowCoLocation() As Boolean

        Return False


    End Function

    ''' <summary>
    ''' Returns one vertex's coordinates through the ByRef arguments.
    ''' </summary>
    Public Sub PrintCoords(Index As Long,
                           ByRef x As Single,
                           ByRef y As Single,
                           ByRef z As Single)

        x = Me.Coord(Index, 0)
        y = Me.Coord(Index, 1)
        z = Me.Coord(Index, 2)


    End Sub

    ''' <summary>
    ''' Writes through Coord, so an index past the end extends the polygon.
    ''' </summary>
    Public Sub AbsorbCoords(Index As Long,
                            x As Single,
                            y As Single,
                            z As Single)

        Me.Coord(Index, 0) = x
        Me.Coord(Index, 1) = y
        Me.Coord(Index, 2) = z


    End Sub

    ''' <summary>
    ''' The closing edge from the last vertex back to the first is included. The result is 0 when
    ''' there are no vertices.
    ''' </summary>
    Public Function LongestSideLength() As Single

        Dim n As Single
        Dim Vertex1 As Long
        Dim Vertex2 As Long

        LongestSideLength = 0

        For Vertex1 = 0 To myNumVerts - 1
            Vertex2 = Vertex1 + 1
            If Vertex2 = myNumVerts Then Vertex2 = 0

            n = Separation(Vertex1, Vertex2)

            If n > LongestSideLength Then LongestSideLength = n
        Next


    End Function

    'in the event this is 3D graphic element, determine range
    'of heights
    Public Function ZRange() As Single

        Dim zmin As Single
        Dim zmax As Single

        ' Reads vertex 0 directly, so at least one vertex must be stored.
        zmax = myVert(2, 0)
        zmin = myVert(2, 0)

        For k = 1 To myNumVerts - 1

            If myVert(2, k) > zmax Then
                zmax = myVert(2, k)
            ElseIf myVert(2, k) < zmin Then
                zmin = myVert(2, k)
            End If
        Next


        Return zmax - zmin

    End Function

End Class
