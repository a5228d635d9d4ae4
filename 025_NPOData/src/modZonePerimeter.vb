Partial Module modZonePerimeter

#Region "Primary Subroutines"

    ''' <summary>
    ''' While this is True, DBGMSG returns at once.
    ''' </summary>
    Private SuppressDebugMessages As Boolean = True

    ''' <summary>
    ''' Returns the total plan length of floor edges at the zone's floor level. It returns 0 when no
    ''' single floor level is found or when any exception is raised, so 0 does not tell failure
    ''' apart from an empty floor. Tolerance serves both for floor-height agreement and for deciding
    ''' which edges lie at the level.
    ''' </summary>
    Public Function FindPerimeterFromZone(myTBDZone As TBD.zone, CountNull As Boolean, Optional Tolerance As Single = 0.05) As Single
        Dim floorMin As Single
        Dim floorMax As Single
        Dim myRunningTotal As Single
        Try
            If Not FindFloorLevel(myTBDZone, floorMin, floorMax, Tolerance) Then
                Return 0
            End If
            ' The level is the midpoint of the range of lowest vertex heights. Example: floorMin
            ' 0.00 and floorMax 0.04 give 0.02, within the default 0.05 of both.
            myRunningTotal = FindPerimeterAtLevel(myTBDZone, (floorMin + floorMax) / 2, CountNull, Tolerance)
            Return myRunningTotal
        Catch
            Return 0
        End Try
    End Function

    Private Function FindPerimeterAtLevel(myTBDZone As TBD.zone, floorLevel As Single, CountNull As Boolean, Tolerance As Single)
        Dim myThisSurface As TBD.zoneSurface
        Dim myThisRoomSurface As TBD.RoomSurface
        Dim SurfaceCounter As Integer
        Dim RoomSurfaceCounter As Integer
        Dim myZPSurface As clsZPSurface
        Dim myPerimeter As Single = 0

        SurfaceCounter = 0
        ' Surfaces are read from index 0 until GetSurface returns Nothing. Every skip must advance
        ' SurfaceCounter before Continue While, or the same surface is read forever.
        While Not myTBDZone.GetSurface(SurfaceCounter) Is Nothing
            myThisSurface = myTBDZone.GetSurface(SurfaceCounter)

            If myThisSurface.inclination > 135 Then
                'ignore ceilings
                SurfaceCounter += 1
                Continue While
            End If
            ' Only inclinations from 45 to 135 inclusive reach the room-surface scan.
            If myThisSurface.inclination < 45 Then
                'ignore walls
                SurfaceCounter += 1
                Continue While
            End If
            If myThisSurface.type = TBD.SurfaceType.stShading Then
                'ignore shading
                SurfaceCounter += 1
                Continue While
            End If
            ' With CountNull False, surfaces whose building element has a non-zero ghost flag are
            ' left out; with True they are counted.
            If Not CountNull Then
                If myThisSurface.buildingElement.ghost <> 0 Then
                    'ignore ghost surfaces
                    SurfaceCounter += 1
                    Continue While
                End If
            End If

            'anything that gets here is a floor... look at its room surfaces
            RoomSurfaceCounter = 0
            While Not myThisSurface.GetRoomSurface(RoomSurfaceCounter) Is Nothing
                myThisRoomSurface = myThisSurface.GetRoomSurface(RoomSurfaceCounter)

                'ignore pure TBD surfaces
                If myThisRoomSurface.GetPerimeter Is Nothing Then
                    ' Room surfaces without a perimeter polygon add nothing.
                    RoomSurfaceCounter += 1
                    Continue While
                End If

                'make a simple surface for the room surface
                myZPSurface = New clsZPSurface
                'set up a safe-polygon condition
                myZPSurface.VH.CopyTBDPoly(myThisRoomSurface.GetPerimeter.GetFace)
                'strip out all zero-length segments from the surface
                myZPSurface.VH.PurgeRedundant(False)
                'if a surface does not have at least 3 points (after purge of duplicates) then it has no area and is not a valid surface
                If myZPSurface.VH.NumVerts() < 3 Then
                    ' The count is checked again after each cleaning step, because each step can
                    ' drop vertices.
                    RoomSurfaceCounter += 1
                    Continue While
                End If
                'disambiguate by finding splits and doing retraction
                myZPSurface.VH.HandleSplits(0.01)
                ' Retraction can leave short or collinear edges, so a second purge with default
                ' settings runs before the count is checked again.
                myZPSurface.VH.PurgeRedundant()
                'if a surface does not have at least 3 points (after purge of duplicates) then it has no area and is not a valid surface
                If myZPSurface.VH.NumVerts() < 3 Then
                    RoomSurfaceCounter += 1
                    Continue While
                End If
                'sort out twists using advanced floor coordinate handler
                DisentangleVH(myZPSurface.VH, False)

                'safety check: only bother proceeding if there are more than two points left
                If myZPSurface.VH.NumVerts < 3 Then
                    RoomSurfaceCounter += 1
                    Continue While
                End If

                ' The outcome of DisentangleVH is not checked; the outline is measured as it was
                ' left. Each room surface is summed separately, so an edge shared by two floor
                ' polygons counts once for each.
                myPerimeter += FindVHPerimeterAtLevel(myZPSurface.VH, floorLevel, Tolerance)

                RoomSurfaceCounter += 1
            End While

            SurfaceCounter += 1
        End While

        Return myPerimeter
    End Function

    ''' <summary>
    ''' Sums the plan (X, Y) length of each edge whose two ends are both within Tolerance of Level,
    ''' including the closing edge from the last vertex to the first. Example: (0,0,0), (4,0,0),
    ''' (4,3,0) at level 0 give 4 + 3 + 5 = 12.
    ''' </summary>
    Private Function FindVHPerimeterAtLevel(myVH As clsZPVertexHolder, Level As Single, Tolerance As Single) As Single
        'simple uncomplicated calculation: looks at the delta-z and delta-L to produce a running total of the perimeter
        Dim VertInd1 As Integer
        Dim VertInd2 As Integer
        Dim V1X As Single
        Dim V2X As Single
        Dim V1Y As Single
        Dim V2Y As Single
        Dim V1Z As Single
        Dim V2Z As Single

        Dim myPerimeter As Single = 0

        For VertInd1 = 0 To CInt(myVH.NumVerts() - 1)
            VertInd2 = VertInd1 + 1
            If VertInd2 > myVH.NumVerts() - 1 Then VertInd2 = 0
            V1Z = myVH(VertInd1, 2)
            V2Z = myVH(VertInd2, 2)
            If IsWithin(Tolerance, V1Z, Level) AndAlso IsWithin(Tolerance, V2Z, Level) Then
                'this line segment is at the right level, so add it
                V1X = myVH(VertInd1, 0)
                V2X = myVH(VertInd2, 0)
                V1Y = myVH(VertInd1, 1)
                V2Y = myVH(VertInd2, 1)
                ' Z is left out of the length, since both ends are already within Tolerance of the
                ' same level.
                myPerimeter += Hypot(V2X - V1X, V2Y - V1Y)
            End If
        Next VertInd1

        Return myPerimeter
    End Function

    ''' <summary>
    ''' Considers only surfaces with inclination exactly 180 and checks that their altitudes agree
    ''' with the first one. It then sets faceMin and faceMax to the range of lowest vertex heights
    ''' over all cleaned room polygons. Returns False on any disagreement, or when no room polygon
    ''' survives cleaning.
    ''' </summary>
    Private Function FindFloorLevel(myTBDZone As TBD.zone, ByRef faceMin As Single, ByRef faceMax As Single, Tolerance As Single) As Boolean
        Dim myThisSurface As TBD.zoneSurface
        Dim myThisRoomSurface As TBD.RoomSurface
        Dim SurfaceCounter As Integer
        Dim RoomSurfaceCounter As Integer
        Dim myZPSurface As clsZPSurface
        Dim firstFloorHeight As Single = 0
        Dim hasFloor As Boolean = False
        Dim firstRoomHeight As Boolean = False

        SurfaceCounter = 0
        While Not myTBDZone.GetSurface(SurfaceCounter) Is Nothing
            myThisSurface = myTBDZone.GetSurface(SurfaceCounter)

            If myThisSurface.inclination <> 180 Then
                'ignore non-flat surfaces
                SurfaceCounter += 1
                Continue While
            End If
            If myThisSurface.type = TBD.SurfaceType.stShading Then
                'ignore shading
                SurfaceCounter += 1
                Continue While
            End If
            ' Every altitude is compared with the first surface's rather than with a running
            ' range, so two altitudes may differ by up to twice Tolerance.
            If hasFloor Then
                'have already established floor level... check that this surface fits in the same plane
                If Not IsWithin(Tolerance, firstFloorHeight, myThisSurface.altitude) Then
                    'floor level is inconsistent... exit
                    DBGMSG("Inconsistent floor level")
                    Return False
                End If
            Else
                'first time for floor
                hasFloor = True
                firstFloorHeight = myThisSurface.altitude
            End If

            'anything that gets here is a floor... look at its room surfaces
            RoomSurfaceCounter = 0
            While Not myThisSurface.GetRoomSurface(RoomSurfaceCounter) Is Nothing
                myThisRoomSurface = myThisSurface.GetRoomSurface(RoomSurfaceCounter)

                'ignore pure TBD surfaces
                If myThisRoomSurface.GetPerimeter Is Nothing Then
                    RoomSurfaceCounter += 1
                    Continue While
                End If

                'make a simple surface for the room surface
                myZPSurface = New clsZPSurface
                'set up a safe-polygon condition
                myZPSurface.VH.CopyTBDPoly(myThisRoomSurface.GetPerimeter.GetFace)
                'strip out all zero-length segments from the surface
                myZPSurface.VH.PurgeRedundant(False)
                'if a surface does not have at least 3 points (after purge of duplicates) then it has no area and is not a valid surface
                If myZPSurface.VH.NumVerts() < 3 Then
                    RoomSurfaceCounter += 1
                    Continue While
                End If
                'disambiguate by finding splits and doing retraction
                myZPSurface.VH.HandleSplits(0.01)
                myZPSurface.VH.PurgeRedundant()
                'if a surface does not have at least 3 points (after purge of duplicates) then it has no area and is not a valid surface
                If myZPSurface.VH.NumVerts() < 3 Then
                    RoomSurfaceCounter += 1
                    Continue While
                End If
                'sort out twists using advanced floor coordinate handler
                DisentangleVH(myZPSurface.VH, False)

                'safety check: only bother proceeding if there are more than two points left
                If myZPSurface.VH.NumVerts < 3 Then
                    RoomSurfaceCounter += 1
                    Continue While
                End If

                'Now look at genuine vertex coordinates and check that they are all at the same level
                Dim VTEMPMIN As Single = myZPSurface.VH.MinZ
                'handle first-time for actual geometry analysis
                If firstRoomHeight Then
                    'confirm that this matches the floor coord (32 bit conversions...)
                    If Not IsWithin(Tolerance, faceMin, VTEMPMIN) Then
                        'floor level is inconsistent... exit
                        DBGMSG("Inconsistent floor level")
                        Return False
                    End If
                    If Not IsWithin(Tolerance, faceMax, VTEMPMIN) Then
                        'floor level is inconsistent... exit
                        DBGMSG("Inconsistent floor level")
                        Return False
                    End If
                    'expand bounds if necessary
                    If VTEMPMIN > faceMax Then faceMax = VTEMPMIN
                    If VTEMPMIN < faceMin Then faceMin = VTEMPMIN
                    If Not IsWithin(Tolerance, faceMax, faceMin) Then
                        'floor level is inconsistent... exit
                        DBGMSG("Inconsistent floor level")
                        Return False
                    End If
                Else
                    firstRoomHeight = True
                    faceMax = VTEMPMIN
                    faceMin = VTEMPMIN
                End If

                RoomSurfaceCounter += 1
            End While

            SurfaceCounter += 1
        End While

        ' This also covers zones whose floor surfaces exist but whose room polygons were all
        ' dropped during cleaning; the caller then returns 0.
        If Not firstRoomHeight Then
            'nothing surfaces under consideration
            Return False
        Else
            Return True
        End If

    End Function

#End Region

#Region "Room surface Trig"
    ''' <summary>
    ''' Tests whether segment Point1-Point2 meets segment Point3-Point4 in X and Y, and writes the
    ''' meeting point to CrossX and CrossY. The ranges carry 0.0001 of slack, so segments that only
    ''' touch at an end count as crossing. Two vertical segments, or two segments whose slopes are
    ''' within 0.0001, are reported as not crossing even when they overlap.
    ''' </summary>
    Private Function LinesCross(Point1() As Single, Point2() As Single, Point3() As Single, Point4() As Single, Optional ByRef CrossX As Single = 0, Optional ByRef CrossY As Single = 0) As Boolean
        Dim Eq1() As Single
        Dim Eq2() As Single
        Dim P1LowX As Single
        Dim P1HighX As Single
        Dim P2LowX As Single
        Dim P2HighX As Single
        Dim P12HighX As Single
        Dim P12LowX As Single
        Dim XInBoth As Boolean
        Dim P1LowY As Single
        Dim P1HighY As Single
        Dim P2LowY As Single
        Dim P2HighY As Single
        Dim P12HighY As Single
        Dim P12LowY As Single

        'convert the two line segments into equations
        Eq1 = LineEquationFromPoints(Point1, Point2)
        Eq2 = LineEquationFromPoints(Point3, Point4)

        'vertical lines don't intersect
        If Eq1(2) = 1 AndAlso Eq2(2) = 1 Then
            Return False

            'parallel non-matching lines never intersect... parallel matching lines are handled in the second criteria check
        ElseIf Eq1(2) = 0 AndAlso Eq2(2) = 0 AndAlso IsWithin(0.0001, Eq1(0), Eq2(0)) Then
            Return False
        End If

        'establish hi-low X bounds for line segment comparisons
        If Eq1(2) = 1 Then 'perpendicular line in segment 1
            P1LowX = Point1(0)
            P1HighX = Point1(0)
            P2LowX = Math.Min(Point3(0), Point4(0))
            P2HighX = Math.Max(Point3(0), Point4(0))
            'force the cross location into line segment 1!
            CrossX = Point1(0)

        ElseIf Eq2(2) = 1 Then 'perpendicular line in segment 2
            P1LowX = Math.Min(Point1(0), Point2(0))
            P1HighX = Math.Max(Point1(0), Point2(0))
            P2LowX = Point3(0)
            P2HighX = Point3(0)
            'force the cross location into line segment 2!
            CrossX = Point3(0)

        Else 'regular lines
            ' The slopes differ by at least 0.0001 on this branch, so the division below is
            ' finite. Example: y = 2x + 1 and y = -x + 4 give CrossX = (4 - 1) / (2 + 1) = 1.
            P1LowX = Math.Min(Point1(0), Point2(0))
            P1HighX = Math.Max(Point1(0), Point2(0))
            P2LowX = Math.Min(Point3(0), Point4(0))
            P2HighX = Math.Max(Point3(0), Point4(0))
            'calculate crossing point
            CrossX = (Eq2(1) - Eq1(1)) / (Eq1(0) - Eq2(0))
        End If

        'establish out-of-range condition where the lines cannot meet due to X separation
        If P1HighX < P2LowX OrElse P2HighX < P1LowX Then Return False

        'establish cross X location and test for all requirements of X condition being met
        P12LowX = Math.Max(P1LowX, P2LowX)
        P12HighX = Math.Min(P1HighX, P2HighX)
        If CrossX > P12LowX AndAlso CrossX < P12HighX Then
            XInBoth = True

        ElseIf CrossX + 0.0001 > P12LowX AndAlso CrossX < P12HighX + 0.0001 Then
            'catch for a one-coord vertical line, or a simple twist
            DBGMSG("INFO: Slight fudge for resolving simple twist")
            XInBoth = True

        ElseIf Eq1(2) = 1 OrElse Eq2(2) = 1 Then
            'any lines perpendicular gives a marginal chance to meet a condition where P12LowX = the other P12HighX
            If CrossX = P12LowX Then
                XInBoth = True
            End If
        End If

        'establish cross Y location
        If XInBoth Then
            ' When segment two is vertical, CrossX is already its X, so Y comes from segment one's
            ' equation.
            If Eq1(2) = 1 Then 'line one is vertical, line two is normal
                CrossY = CrossX * Eq2(0) + Eq2(1)
            Else 'line one is normal
                CrossY = CrossX * Eq1(0) + Eq1(1)
            End If
        Else
            Return False
        End If

        'establish out-of-range condition where the lines cannot meet due to Y separation
        P1LowY = Math.Min(Point1(1), Point2(1))
        P1HighY = Math.Max(Point1(1), Point2(1))
        P2LowY = Math.Min(Point3(1), Point4(1))
        P2HighY = Math.Max(Point3(1), Point4(1))

        'establish cross Y location and test for all requirements of Y condition being met
        P12LowY = Math.Max(P1LowY, P2LowY)
        P12HighY = Math.Min(P1HighY, P2HighY)

        ' Unlike the X test, the Y range is inclusive even before the 0.0001 slack.
        If CrossY >= P12LowY AndAlso CrossY <= P12HighY Then
            Return True
        ElseIf CrossY + 0.0001 >= P12LowY AndAlso CrossY <= P12HighY + 0.0001 Then
            'catch for a one-coord vertical line, or a simple twist
            DBGMSG("INFO: Slight fudge for resolving simple twist")
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns {slope, intercept, 0}, or {x, 0, 1} for a vertical line. Only X and Y are read. Two
    ''' points with equal X, including coincident points, give a vertical line at that X.
    ''' </summary>
    Private Function LineEquationFromPoints(v1() As Single, v2() As Single) As Single()
        'given two 3D vectors, convert the line segment into an eq of the line in the form of (y = mx + c)
        'if the line is perfectly vertical in 3D; then the result will show x = c and Eq(2) will be 1
        Dim yDiff As Single
        Dim xDiff As Single
        Dim Eq(2) As Single

        yDiff = v2(1) - v1(1)
        xDiff = v2(0) - v1(0)

        If xDiff = 0 Then
            'vertical line: x = c
            Eq(2) = 1
            Eq(0) = v1(0)
            Eq(1) = 0
        Else
            'slope formula except dealing with a line with no length
            Eq(2) = 0
            If yDiff = 0 Then
                Eq(0) = 0
            Else
                Eq(0) = yDiff / xDiff
            End If
            Eq(1) = v1(1) - (Eq(0) * v1(0))
        End If

        ' Slopes steeper than 10000 are treated as vertical at v1's X. Example: (0,0) to
        ' (0.00001,1) has slope 100000 and becomes x = 0. A vertical result holds X in Eq(0), so
        ' an X beyond 10000 also enters here and is rewritten with the same values.
        If Eq(0) > 10000 OrElse Eq(0) < -10000 Then
            'convert it to a perpendicular line
            Eq(2) = 1
            Eq(0) = v1(0)
            Eq(1) = 0
        End If

        Return Eq
    End Function

    Private Function Hypot(s1 As Single, s2 As Single) As Single
        'returns the hypotenuse of 2 sides
        Return ((s1 * s1) + (s2 * s2)) ^ 0.5
    End Function

    Private Function Hypot(s1 As Single, s2 As Single, s3 As Single) As Single
        'returns the hypotenuse of 3 sides
        Return ((s1 * s1) + (s2 * s2) + (s3 * s3)) ^ 0.5
    End Function

    Private Function PointsWithin2D(Point1() As Single, Point2() As Single, tolerance As Single) As Boolean
        'identify whether two 3D points are within a specified range of each other
        If IsWithin(tolerance, Point1(0), Point2(0)) Then
            If IsWithin(tolerance, Point1(1), Point2(1)) Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' The test is strict, so a difference of exactly tol is not within. Example: tol 0.05 with a =
    ''' 0 and b = 0.05 gives False. A tol of zero or less never matches, not even equal values.
    ''' </summary>
    Private Function IsWithin(tol As Single, a As Single, b As Single) As Boolean
        'simple function to identify if b is within the bounds of a +/- tol
        'needed since TBD uses singles, but VB6 uses doubles and there is a discrepancy
        If (a + tol > b) AndAlso (b + tol > a) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub DBGMSG(myString As String)
        If SuppressDebugMessages Then Exit Sub
    End Sub

#End Region

#Region "clsZPPolygonHandler (2D)"
    'private class to handle 2D polygons (which "have to" occupy 2 axes)

    Private Class clsZPSurface
        'simple class to hold an X,Y,Z list of coordinates that are the foundation of a surface
        Public VH As clsZPVertexHolder
        Public Sub New()
            VH = New clsZPVertexHolder
        End Sub
    End Class

    ''' <summary>
    ''' Holds a closed outline as an ordered vertex list, with the last vertex joining back to the
    ''' first. Every method relies on NumVerts, so anything that resizes myVert must keep it in
    ''' step.
    ''' </summary>
    Private Class clsZPVertexHolder
        'private array to store 3D points in a non-rigorous vertex holder
        'needed since surfaces may be reflected and have to be processed in 3D
        Private myNumVerts As Long
        Private myVert(,) As Single
        Private my2DPoly As New clsFlatPolygon

        ''' <summary>
        ''' The array is stored as (dimension, vertex) while the indexer takes (vertex, dimension).
        ''' ReDim Preserve can only resize the last dimension, so the vertex index has to come last
        ''' for the holder to grow.
        ''' </summary>
        Default Public Property Coord(VIndex As Long, DIndex As Long) As Single
            Get
                Return myVert(DIndex, VIndex)
            End Get
            Set(value As Single)
                'Check that the upper index is still legal
                If VIndex >= NumVerts Then
                    ' Writing at or past NumVerts grows the holder to VIndex + 1 vertices, and any
                    ' skipped vertices stay at (0,0,0). Example: setting vertex 5 on an empty
                    ' holder leaves vertices 0 to 4 at the origin.
                    ReDim Preserve myVert(2, VIndex)
                    NumVerts = VIndex + 1
                End If
                myVert(DIndex, VIndex) = value
                If value.ToString = "NaN" Then DBGMSG("WHAT?")
            End Set
        End Property

        Public Property NumVerts() As Long
            Get
                Return myNumVerts
            End Get
            Set(myValue As Long)
                myNumVerts = myValue
            End Set
        End Property

        Public Property TwoDPoly() As clsFlatPolygon
            'stores or returns a 2D version of the vertexholder
            Get
                Return my2DPoly
            End Get
            Set(value As clsFlatPolygon)
                my2DPoly = value
            End Set
        End Property

        ''' <summary>
        ''' Removes one vertex and shifts the rest down. With AllowScrolling an index past the end
        ''' is taken as vertex 0. Without it, an index past the end shifts nothing and the shrink
        ''' removes the last vertex.
        ''' </summary>
        Public Sub DropVertex(VIndex As Long, Optional AllowScrolling As Boolean = False)
            Dim myIndex As Long

            'allow for the possibility that the upper limit is being hit
            If AllowScrolling Then
                If VIndex > Me.NumVerts - 1 Then
                    VIndex = 0
                End If
            End If

            'run through subsequent indices to remap them
            For myIndex = VIndex To Me.NumVerts - 2
                myVert(0, myIndex) = myVert(0, myIndex + 1)
                myVert(1, myIndex) = myVert(1, myIndex + 1)
                myVert(2, myIndex) = myVert(2, myIndex + 1)
            Next
            'now shrink the vertex array by 1 point via a preserve command
            ReDim Preserve myVert(2, Me.NumVerts - 2)
            'and drop the vertex count by 1
            Me.NumVerts = Me.NumVerts - 1
        End Sub

        ''' <summary>
        ''' Walks each vertex i together with the next two, wrapping at the end. It removes vertex
        ''' i+1 when edge i to i+1 is shorter than 0.001 in every axis, and vertex i+2 when edge i+1
        ''' to i+2 is. It also removes vertex i+1 when the two edges run the same way, or, unless
        ''' ignoreReversal is set, straight back. It stops when fewer than two vertices remain.
        ''' </summary>
        Public Sub PurgeRedundant(Optional ignoreReversal As Boolean = False, Optional zeal As Single = 0.0001)
            'strips out any zero-length segments from a surface to ensure that one angle is left with real zero and an opposite angle
            'ignoreReversal allows the calling routine to specify whether to ignore coordinates that have the same length but are in an opposite direction to the line segment prior to them
            'zeal sets the tolerance used when comparing the normalised directions of successive segments

            Dim iVert As Long
            Dim dVert As Long
            Dim tVert As Long
            Dim mVert As Long
            Dim myNumVerts As Long
            Dim myDist As Single
            Dim DXPoint As Single
            Dim DYPoint As Single
            Dim DZPoint As Single
            Dim DXCurr As Single
            Dim DYCurr As Single
            Dim DZCurr As Single

            myNumVerts = Me.NumVerts
            iVert = 0
            Do While iVert < myNumVerts
                'if there are fewer than two vertices then leave
                If myNumVerts < 2 Then Exit Do

                'prepare the three current indices
                dVert = iVert
                tVert = iVert + 1
                If tVert >= myNumVerts Then tVert = tVert - myNumVerts
                mVert = iVert + 2
                If mVert >= myNumVerts Then mVert = mVert - myNumVerts

                'establish the first vector
                DXPoint = myVert(0, tVert) - myVert(0, dVert)
                DYPoint = myVert(1, tVert) - myVert(1, dVert)
                DZPoint = myVert(2, tVert) - myVert(2, dVert)

                'test for zero-length
                myDist = Math.Max(Math.Max(Math.Abs(DXPoint), Math.Abs(DYPoint)), Math.Abs(DZPoint))
                ' The zero-length threshold is fixed at 0.001 in the largest axis; zeal only
                ' governs the direction comparison.
                If myDist < 0.001 Then
                    'vector is below the threshold of definition... remove the redundant coordinate and restart analysis from the beginning
                    Me.DropVertex(tVert)
                    myNumVerts = myNumVerts - 1
                    ' Stepping back two positions, never below 0, tests again the vertices whose
                    ' following edges changed with the removal.
                    If iVert > 0 Then iVert = iVert - 1
                    If iVert > 0 Then iVert = iVert - 1
                Else
                    'normalise the first vector
                    DXPoint = DXPoint / myDist
                    ' Directions are scaled by their largest component rather than their Euclidean
                    ' length, which is enough to compare them: (2,1,0) and (4,2,0) both become
                    ' (1,0.5,0).
                    DYPoint = DYPoint / myDist
                    DZPoint = DZPoint / myDist

                    'secondary test: catch near-zero-length vectors
                    'establish the second vector
                    DXCurr = myVert(0, mVert) - myVert(0, tVert)
                    DYCurr = myVert(1, mVert) - myVert(1, tVert)
                    DZCurr = myVert(2, mVert) - myVert(2, tVert)

                    'test for zero-length
                    myDist = Math.Max(Math.Max(Math.Abs(DXCurr), Math.Abs(DYCurr)), Math.Abs(DZCurr))
                    If myDist < 0.001 Then
                        'vector below the threshold of definition... remove the redundant coordinate and continue
                        Me.DropVertex(mVert)
                        myNumVerts = myNumVerts - 1
                        If iVert > 0 Then iVert = iVert - 1
                        If iVert > 0 Then iVert = iVert - 1
                    Else
                        'normalise the second vector
                        DXCurr = DXCurr / myDist
                        DYCurr = DYCurr / myDist
                        DZCurr = DZCurr / myDist

                        'test for equivalent rounded values
                        If IsWithin(zeal, DXPoint, DXCurr) AndAlso IsWithin(zeal, DYPoint, DYCurr) AndAlso IsWithin(zeal, DZPoint, DZCurr) Then
                            'remove the redundant coordinate
                            Me.DropVertex(tVert)
                            myNumVerts = myNumVerts - 1
                            If iVert > 0 Then iVert = iVert - 1
                            If iVert > 0 Then iVert = iVert - 1
                        ElseIf ignoreReversal = False AndAlso IsWithin(zeal, DXPoint, -DXCurr) AndAlso IsWithin(zeal, DYPoint, -DYCurr) AndAlso IsWithin(zeal, DZPoint, -DZCurr) Then
                            'remove the redundant coordinate
                            Me.DropVertex(tVert)
                            myNumVerts = myNumVerts - 1
                            If iVert > 0 Then iVert = iVert - 1
                            If iVert > 0 Then iVert = iVert - 1
                        Else
                            iVert += 1
                        End If
                    End If
                End If

            Loop
        End Sub

        ''' <summary>
        ''' Places vertex Index at Distance from the vertex before it, along the direction it
        ''' already lies in. Example: previous (0,0,0), this (3,4,0) and Distance 2 give
        ''' (1.2,1.6,0). Index may run from -NumVerts to NumVerts - 1; a negative value wraps once.
        ''' </summary>
        Public Sub RelocateVertex(Index As Long, Distance As Single)
            'move a point directly away from the previous point by the specified distance

            'index
            Dim PreviousIndex As Long
            Dim ThisIndex As Long
            'origins
            Dim CoordX As Single
            Dim CoordY As Single
            Dim CoordZ As Single
            'deltas
            Dim DeltaX As Single
            Dim DeltaY As Single
            Dim DeltaZ As Single
            'revised points
            Dim NewX As Single
            Dim NewY As Single
            Dim NewZ As Single

            'spacial separation
            Dim Separation As Single

            'setup previous index
            PreviousIndex = Index - 1
            If PreviousIndex < 0 Then PreviousIndex = PreviousIndex + NumVerts
            'setup for current index with trap to ensure it will not fall off the negative end of the array
            ThisIndex = Index
            If ThisIndex < 0 Then ThisIndex = ThisIndex + NumVerts

            'read origin coordinate
            CoordX = myVert(0, PreviousIndex)
            CoordY = myVert(1, PreviousIndex)
            CoordZ = myVert(2, PreviousIndex)

            'calculate approximate nominal X, Y, Z deltas
            DeltaX = myVert(0, ThisIndex) - CoordX
            DeltaY = myVert(1, ThisIndex) - CoordY
            DeltaZ = myVert(2, ThisIndex) - CoordZ
            Separation = Hypot(DeltaX, DeltaY, DeltaZ)

            'generate revised coordinates
            If Separation <> 0 Then
                NewX = CoordX + (DeltaX * (Distance / Separation))
                NewY = CoordY + (DeltaY * (Distance / Separation))
                NewZ = CoordZ + (DeltaZ * (Distance / Separation))
            Else
                'no information for re-location via geometry... don't move it
                NewX = CoordX
                NewY = CoordY
                NewZ = CoordZ
            End If

            'save the information in the CoordHolder
            myVert(0, ThisIndex) = NewX
            myVert(1, ThisIndex) = NewY
            myVert(2, ThisIndex) = NewZ
        End Sub

        ''' <summary>
        ''' Heron's formula applied to the three 3D side lengths. For nearly straight corners the
        ''' product can round slightly below zero, and Math.Sqrt then gives NaN.
        ''' </summary>
        Private Function AreaVertexTriangle(v1 As Long, v2 As Long, v3 As Long) As Single
            'return the area of the triangle defined by the points at v1, v2 and v3

            Dim Side1 As Single
            Dim Side2 As Single
            Dim Side3 As Single

            Side1 = Separation(v1, v2)
            Side2 = Separation(v2, v3)
            Side3 = Separation(v3, v1)

            'calculate the area of a triangle based upon the length of sides
            Dim s As Single
            s = (Side1 + Side2 + Side3) / 2
            Dim Ar As Single
            Ar = s * (s - Side1) * (s - Side2) * (s - Side3)
            If Ar = 0 Then
                'catch equal-sided triangles and handle them
                If IsWithin(0.0001, Side1, Side2) Then
                    If IsWithin(0.0001, Side2, Side3) Then
                        Ar = s * s * 0.25 * 1.73205
                        Return Ar
                    End If
                End If

                Return 0
            End If
            Ar = Math.Sqrt(Ar)

            Return Ar
        End Function

        ''' <summary>
        ''' Returns the vertex whose corner with its two neighbours has the largest area, or -10 for
        ''' an empty holder. A NaN area never compares greater, so such a vertex is never chosen.
        ''' </summary>
        Public Function TipLargestTriangle() As Long
            'identify which index now has the largest triangle out of the available coordinates
            Dim vPrev As Long
            Dim vCurr As Long
            Dim vNext As Long
            Dim myLargest As Long
            Dim myLargestSofar As Single
            Dim myArea As Single

            myLargest = -10
            myLargestSofar = -9999999
            For vCurr = 0 To Me.NumVerts - 1
                vPrev = vCurr - 1
                If vPrev < 0 Then vPrev = Me.NumVerts - 1
                vNext = vCurr + 1
                If vNext > Me.NumVerts - 1 Then vNext = 0

                myArea = AreaVertexTriangle(vPrev, vCurr, vNext)

                If myArea > myLargestSofar Then
                    myLargestSofar = myArea
                    myLargest = vCurr
                End If
            Next

            Return myLargest
        End Function

        Public Function Separation(Ind1 As Long, Ind2 As Long) As Single
            'return the 3D distance between Ind1 and Ind2 in the VertexHolder

            Dim dX As Single
            Dim dY As Single
            Dim dZ As Single

            dX = myVert(0, Ind1) - myVert(0, Ind2)
            dY = myVert(1, Ind1) - myVert(1, Ind2)
            dZ = myVert(2, Ind1) - myVert(2, Ind2)

            Return Hypot(dX, dY, dZ)
        End Function

        ''' <summary>
        ''' Moves vertex Index by Distance along the edge towards its neighbour, the next one when
        ''' Forwards and the previous one otherwise. The neighbour stays put. Example: Index at
        ''' (10,0,0), neighbour at (0,0,0) and Distance 0.02 give (9.98,0,0).
        ''' </summary>
        Private Sub Retract(Index As Long, Forwards As Boolean, Distance As Single)
            'draw Index back along the vector towards the preceding or following index
            'the lines are retracted by the amount required to move Index "Distance" away from the origin the retraction is coming from

            'index
            Dim EndIndex As Long
            'simple distances
            Dim dHeight As Single
            Dim dWidth As Single
            Dim dDepth As Single
            Dim Separation As Single
            Dim NominalRetractHeight As Single
            Dim NominalRetractWidth As Single
            Dim NominalRetractDepth As Single

            'establish which end is being threatened by the retraction/extrapolation
            If Forwards Then
                'extrapolating forwards, so the second end is just further along the array
                EndIndex = Index + 1
                If EndIndex = Me.NumVerts Then EndIndex = 0
            Else
                'extrapolating backwards, so the second end is just back along the array
                EndIndex = Index - 1
                If EndIndex = -1 Then EndIndex = Me.NumVerts - 1
            End If

            'get nominal retraction
            dWidth = myVert(0, EndIndex) - myVert(0, Index)
            dHeight = myVert(1, EndIndex) - myVert(1, Index)
            dDepth = myVert(2, EndIndex) - myVert(2, Index)
            Separation = Hypot(dWidth, dHeight, dDepth)
            NominalRetractWidth = dWidth * (Distance / Separation)
            NominalRetractHeight = dHeight * (Distance / Separation)
            NominalRetractDepth = dDepth * (Distance / Separation)

            'retract by the calculated amount
            Dim Retract As Boolean = True
            Dim OrigWidth As Single
            Dim OrigHeight As Single
            Dim OrigDepth As Single
            OrigWidth = myVert(0, Index)
            OrigHeight = myVert(1, Index)
            OrigDepth = myVert(2, Index)
            ' If Single rounding leaves all three coordinates unchanged, the step grows by half
            ' and is applied again. A change in any one axis ends the loop.
            Do While Retract
                Retract = False
                myVert(0, Index) += NominalRetractWidth
                myVert(1, Index) += NominalRetractHeight
                myVert(2, Index) += NominalRetractDepth
                'ensure that the extrapolation is not too small after rounding off
                If (myVert(0, Index) = OrigWidth) AndAlso (myVert(1, Index) = OrigHeight) AndAlso (myVert(2, Index) = OrigDepth) Then
                    DBGMSG("Stronger retraction needed")
                    Retract = True
                    'enhance the strength of the retraction by half in all dimensions
                    NominalRetractWidth = NominalRetractWidth * 1.5
                    NominalRetractHeight = NominalRetractHeight * 1.5
                    NominalRetractDepth = NominalRetractDepth * 1.5
                End If
            Loop

        End Sub

        ''' <summary>
        ''' Finds places where the outline runs along the same edge in both directions. This is when
        ''' vertex firstOffender coincides with firstDefender and the vertex before firstOffender
        ''' coincides with the vertex after firstDefender, all within tolerance. Each of the four
        ''' vertices is pulled back along its other edge, away from the shared one, by twice
        ''' tolerance.
        ''' </summary>
        Public Sub HandleSplits(tolerance As Single)
            'Simple program to identify any locations where a surface has two internal spikes that go so high that they split

            Dim newAnchor As Long
            Dim firstOffender As Long
            Dim firstDefender As Long
            Dim secondOffender As Long

            Dim lastVertex As Long
            lastVertex = Me.NumVerts - 1

            ' Outlines with fewer than seven vertices are left unchanged.
            If lastVertex < 6 Then Exit Sub

            For firstOffender = 0 To lastVertex
                'establish the anchor point before the first offender
                newAnchor = firstOffender - 1
                If newAnchor < 0 Then newAnchor = lastVertex

                For firstDefender = 0 To lastVertex
                    If firstDefender <> firstOffender Then
                        secondOffender = firstDefender + 1
                        If secondOffender > lastVertex Then secondOffender = 0

                        'check whether offender 1, defender 1, offender 2 and defender 2 are all in the same position
                        If IsWithin(tolerance, myVert(0, firstOffender), myVert(0, firstDefender)) AndAlso IsWithin(tolerance, myVert(0, firstOffender), myVert(0, firstDefender)) AndAlso
                            IsWithin(tolerance, myVert(1, firstOffender), myVert(1, firstDefender)) AndAlso IsWithin(tolerance, myVert(2, firstOffender), myVert(2, firstDefender)) AndAlso
                            IsWithin(tolerance, myVert(0, newAnchor), myVert(0, secondOffender)) AndAlso IsWithin(tolerance, myVert(1, newAnchor), myVert(1, secondOffender)) AndAlso
                            IsWithin(tolerance, myVert(2, newAnchor), myVert(2, secondOffender)) Then

                            'break the link between these two... retract them by the minimum tolerance to make sure that they are in different locations
                            'start by retracting both inwards on themselves
                            Retract(newAnchor, False, tolerance * 2)
                            ' With the 0.01 that the callers pass, each vertex moves 0.02.
                            Retract(firstOffender, True, tolerance * 2)
                            'apply retractions to defenders
                            Retract(firstDefender, False, tolerance * 2)
                            Retract(secondOffender, True, tolerance * 2)
                        End If
                    End If
                Next
            Next

        End Sub

        ''' <summary>
        ''' Offsets are subtracted, so passing vertex 0's coordinates puts vertex 0 at the origin.
        ''' </summary>
        Public Sub CopyVH(sourceVH As clsZPVertexHolder, offsetX As Single, offsetY As Single, offsetZ As Single)
            'copy an entire vertex holder into this one, offset according to the setzero point given with the param
            Dim vertTrack As Long

            Me.NumVerts = sourceVH.NumVerts
            ReDim Preserve myVert(0 To 2, 0 To Me.NumVerts - 1)

            For vertTrack = 0 To Me.NumVerts - 1
                myVert(0, vertTrack) = sourceVH.Coord(vertTrack, 0) - offsetX
                myVert(1, vertTrack) = sourceVH.Coord(vertTrack, 1) - offsetY
                myVert(2, vertTrack) = sourceVH.Coord(vertTrack, 2) - offsetZ
            Next

        End Sub

        ''' <summary>
        ''' Reads points from index 0 until GetPoint returns Nothing. A polygon with no points sets
        ''' NumVerts to 0.
        ''' </summary>
        Public Sub CopyTBDPoly(sourcePoly As TBD.Polygon)
            'copies any surface from TBD using the interface declared at the top

            Dim vertTrack As Long
            Dim tbdPoint As TBD.TasPoint
            vertTrack = 0
            Do While Not sourcePoly.GetPoint(vertTrack) Is Nothing
                ReDim Preserve myVert(0 To 2, 0 To vertTrack)
                tbdPoint = sourcePoly.GetPoint(vertTrack)
                myVert(0, vertTrack) = tbdPoint.x
                myVert(1, vertTrack) = tbdPoint.y
                myVert(2, vertTrack) = tbdPoint.z
                vertTrack += 1
            Loop

            Me.NumVerts = vertTrack
        End Sub

        ''' <summary>
        ''' 99999 is the starting value, so an empty holder, or one whose points are all at or above
        ''' 99999, reports 99999.
        ''' </summary>
        Public Function MinZ() As Single
            Dim l_min As Single
            Dim lv As Long
            l_min = 99999.0#
            For lv = 0 To NumVerts - 1
                If myVert(2, lv) < l_min Then l_min = myVert(2, lv)
            Next lv
            MinZ = l_min
        End Function

    End Class

    ''' <summary>
    ''' X and Y are parallel arrays that share one upper limit. Writing either past the limit grows
    ''' both, and skipped entries stay at 0. An upper limit of -1 means empty.
    ''' </summary>
    Private Class clsFlatPolygon
        'private array to store 2D points... does basic math handling
        Private myX() As Single
        Private myY() As Single

        Private myUpperLimit As Long = -1

        Default Public Property X(Index As Long) As Single
            Get
                Return myX(Index)
            End Get
            Set(value As Single)
                If Index > myUpperLimit Then
                    myUpperLimit = Index
                    ReDim Preserve myX(Index)
                    ReDim Preserve myY(Index)
                End If
                myX(Index) = value
            End Set
        End Property

        Public Property Y(Index As Long) As Single
            Get
                Return myY(Index)
            End Get
            Set(value As Single)
                If Index > myUpperLimit Then
                    myUpperLimit = Index
                    ReDim Preserve myX(Index)
                    ReDim Preserve myY(Index)
                End If
                myY(Index) = value
            End Set
        End Property

        Public Function NumVerts() As Long
            Return myUpperLimit + 1
        End Function

        Public Sub AddCoord(newX As Single, newY As Single)
            myUpperLimit += 1
            ReDim Preserve myX(myUpperLimit)
            ReDim Preserve myY(myUpperLimit)
            myX(myUpperLimit) = newX
            myY(myUpperLimit) = newY
        End Sub

        Public Sub DropCoord(Index As Long)
            Dim myIndex As Long
            'run through subsequent indices to remap them
            For myIndex = Index To myUpperLimit - 1
                myX(myIndex) = myX(myIndex + 1)
                myY(myIndex) = myY(myIndex + 1)
            Next
            'now shrink the vertex array by 1 point via a preserve command
            ReDim Preserve myX(myUpperLimit - 1)
            ReDim Preserve myY(myUpperLimit - 1)
            'and drop the vertex count by 1
            myUpperLimit -= 1
        End Sub

        Public Function GetPoint(Index As Long) As Single()
            Dim retArr() As Single = {myX(Index), myY(Index)}
            Return retArr
        End Function

        ''' <summary>
        ''' The same walk as the 3D PurgeRedundant, but one tolerance serves both the zero-length
        ''' test, which here is inclusive, and the direction comparison. Reversals are always
        ''' removed.
        ''' </summary>
        Public Function PurgeRedundant(tolerance As Single) As Boolean
            'strips out any zero-length segments from a surface to ensure that one angle is left with real zero and an opposite angle

            Dim iVert As Long
            Dim dVert As Long
            Dim tVert As Long
            Dim mVert As Long
            Dim myNumVerts As Long
            Dim myDist As Single
            Dim DXPoint As Single
            Dim DYPoint As Single
            Dim DXCurr As Single
            Dim DYCurr As Single

            myNumVerts = Me.NumVerts
            iVert = 0
            Do While iVert < myNumVerts
                'if there are fewer than two vertices then leave
                If myNumVerts < 2 Then Exit Do

                'prepare the three current indices
                dVert = iVert
                tVert = iVert + 1
                If tVert >= myNumVerts Then tVert = tVert - myNumVerts
                mVert = iVert + 2
                If mVert >= myNumVerts Then mVert = mVert - myNumVerts

                'establish the first vector
                DXPoint = myX(tVert) - myX(dVert)
                DYPoint = myY(tVert) - myY(dVert)

                'test for zero-length
                myDist = Math.Max(Math.Abs(DXPoint), Math.Abs(DYPoint))
                If myDist <= tolerance Then
                    'vector is below the threshold of definition... remove the redundant coordinate and restart analysis from the beginning
                    Me.DropCoord(tVert)
                    myNumVerts = myNumVerts - 1
                    If iVert > 0 Then iVert = iVert - 1
                    If iVert > 0 Then iVert = iVert - 1
                Else
                    'normalise the first vector
                    DXPoint = DXPoint / myDist
                    DYPoint = DYPoint / myDist

                    'secondary test: catch near-zero-length vectors
                    'establish the second vector
                    DXCurr = myX(mVert) - myX(tVert)
                    DYCurr = myY(mVert) - myY(tVert)

                    'test for zero-length
                    myDist = Math.Max(Math.Abs(DXCurr), Math.Abs(DYCurr))
                    If myDist <= tolerance Then
                        'vector below the threshold of definition... remove the redundant coordinate and continue
                        Me.DropCoord(mVert)
                        myNumVerts = myNumVerts - 1
                        If iVert > 0 Then iVert = iVert - 1
                        If iVert > 0 Then iVert = iVert - 1
                    Else
                        'normalise the second vector
                        DXCurr = DXCurr / myDist
                        DYCurr = DYCurr / myDist

                        'test for equivalent rounded values
                        If IsWithin(tolerance, DXPoint, DXCurr) AndAlso IsWithin(tolerance, DYPoint, DYCurr) Then
                            'remove the redundant coordinate
                            Me.DropCoord(tVert)
                            myNumVerts = myNumVerts - 1
                            If iVert > 0 Then iVert = iVert - 1
                            If iVert > 0 Then iVert = iVert - 1
                        ElseIf IsWithin(tolerance, DXPoint, -DXCurr) AndAlso IsWithin(tolerance, DYPoint, -DYCurr) Then
                            'remove the redundant coordinate
                            Me.DropCoord(tVert)
                            myNumVerts = myNumVerts - 1
                            If iVert > 0 Then iVert = iVert - 1
                            If iVert > 0 Then iVert = iVert - 1
                        Else
                            iVert += 1
                        End If
                    End If
                End If

            Loop
        End Function

        Public Function Separation(Ind1 As Long, Ind2 As Long) As Single
            'return the distance between Ind1 and Ind2 as defined by the two axes in the flat polygon

            Dim dX As Single
            Dim dY As Single

            dX = myX(Ind1) - myX(Ind2)
            dY = myY(Ind1) - myY(Ind2)

            Return Hypot(dX, dY)
        End Function

        ''' <summary>
        ''' Appends to whatever this polygon already holds.
        ''' </summary>
        Public Sub CopyPoly(otherPol As clsFlatPolygon)
            Dim iPoint As Long
            For iPoint = 0 To otherPol.NumVerts - 1
                Me.AddCoord(otherPol.X(iPoint), otherPol.Y(iPoint))
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Each entry pairs a vertex index dropped from the flat outline with the distance used to move
    ''' its predecessor. KitSize is the last index, -1 when empty, so the entry count is KitSize +
    ''' 1.
    ''' </summary>
    Private Class SimpleTwistCuts
        'private class to apply small repair kit to allow for simple twists to be cut out
        Private myRepIndex() As Long
        Private myRepDist() As Single

        Default Public Property RepIndex(Index As Long) As Long
            Get
                Return myRepIndex(Index)
            End Get
            Set(value As Long)
                If Index > KitSize() Then
                    ReDim Preserve myRepIndex(Index)
                    ReDim Preserve myRepDist(Index)
                End If
                myRepIndex(Index) = value
            End Set
        End Property

        Public Property RepDist(Index As Long) As Single
            Get
                Return myRepDist(Index)
            End Get
            Set(value As Single)
                If Index > KitSize() Then
                    ReDim Preserve myRepIndex(Index)
                    ReDim Preserve myRepDist(Index)
                End If
                myRepDist(Index) = value
            End Set
        End Property

        Public Function KitSize() As Long
            If myRepIndex Is Nothing Then
                Return -1
            Else
                Return UBound(myRepIndex)
            End If
        End Function
    End Class

    ''' <summary>
    ''' SevIndex is kept per entry; DisentangleVH drops SevIndex + 1 vertices after RepIndex for
    ''' each entry.
    ''' </summary>
    Private Class clsBigTwistCuts
        'private class to apply big repair kit to allow for complex twists to be cut out
        Private myRepIndex() As Long
        Private myRepDist() As Single
        Private mySevIndex() As Long

        Default Public Property RepIndex(Index As Long) As Long
            Get
                Return myRepIndex(Index)
            End Get
            Set(value As Long)
                If Index > KitSize() Then
                    ReDim Preserve myRepIndex(Index)
                    ReDim Preserve myRepDist(Index)
                    ReDim Preserve mySevIndex(Index)
                End If
                myRepIndex(Index) = value
            End Set
        End Property

        Public Property SevIndex(Index As Long) As Long
            Get
                Return mySevIndex(Index)
            End Get
            Set(value As Long)
                If Index > KitSize() Then
                    ReDim Preserve myRepIndex(Index)
                    ReDim Preserve myRepDist(Index)
                    ReDim Preserve mySevIndex(Index)
                End If
                mySevIndex(Index) = value
            End Set
        End Property

        Public Property RepDist(Index As Long) As Single
            Get
                Return myRepDist(Index)
            End Get
            Set(value As Single)
                If Index > KitSize() Then
                    ReDim Preserve myRepIndex(Index)
                    ReDim Preserve myRepDist(Index)
                    ReDim Preserve mySevIndex(Index)
                End If
                myRepDist(Index) = value
            End Set
        End Property

        Public Function KitSize() As Long
            If myRepIndex Is Nothing Then
                Return -1
            Else
                Return UBound(myRepIndex)
            End If
        End Function
    End Class

#End Region

#Region "Polygon Analysing Formulae"

    ''' <summary>
    ''' The order is purge, then simple twists, then big twists, with another purge after each kind
    ''' that made a repair.
    ''' </summary>
    Private Sub CornerPrep(ByRef my2DPoly As clsFlatPolygon)
        'tidy a 2D polygon by removing redundant coordinates and any twists nested within it
        my2DPoly.PurgeRedundant(0.001)
        Dim myRepKit As SimpleTwistCuts = New SimpleTwistCuts
        myRepKit = CutOffSimpleTwists(my2DPoly, my2DPoly.NumVerts - 1)
        If Not myRepKit Is Nothing Then
            DBGMSG("Small twist within a big twist")
            my2DPoly.PurgeRedundant(0.001)
        End If
        Dim myBigRepKit As clsBigTwistCuts = New clsBigTwistCuts
        myBigRepKit = CutOffBigTwists(my2DPoly, my2DPoly.NumVerts - 1)
        If Not myBigRepKit Is Nothing Then
            DBGMSG("Big twist within a big twist")
            my2DPoly.PurgeRedundant(0.001)
        End If
    End Sub

    ''' <summary>
    ''' Works on the first Limit + 1 vertices and returns Nothing when no crossing is found. When
    ''' segment (i-3, i-2) crosses segment (i-1, i), vertex i-2 is moved onto the crossing and
    ''' vertex i-1 is dropped, which turns the small loop into a straight path.
    ''' </summary>
    Private Function CutOffSimpleTwists(ByRef my2DPoly As clsFlatPolygon, Limit As Long) As SimpleTwistCuts
        'try to find and remove simple twists... i.e. those that have a simple mistraversal of the surface
        Dim OuterLoopVPrev() As Single
        Dim OuterLoopVCurr() As Single
        Dim InnerLoopVPrev() As Single
        Dim InnerLoopVCurr() As Single
        ReDim OuterLoopVPrev(1)
        ReDim OuterLoopVCurr(1)
        ReDim InnerLoopVPrev(1)
        ReDim InnerLoopVCurr(1)

        Dim UpperLimit As Long
        Dim iVert As Long
        Dim iPrevVert As Long
        Dim iDPrevVert As Long
        Dim iCurrVert As Long
        Dim dCurrVert As Long
        Dim X12 As Single
        Dim Y12 As Single
        Dim myRepKit As SimpleTwistCuts = Nothing
        Dim myNumFound As Long = 0
        Dim myTempNum As Single = 0

        ' iVert runs up to UpperLimit + 2 and the indices wrap, so segment pairs that span the end
        ' of the list are tested too.
        UpperLimit = Limit
        iVert = 1
        'establish an outer loop for locating a causal twist
        Do While iVert <= UpperLimit + 2
            ' At least four vertices are needed, because the two tested segments are separated by
            ' one edge.
            If UpperLimit < 3 Then Exit Do

            'setup outer loop, which is freezable because it steps backwards with the previous point
            iPrevVert = iVert - 3
            If iPrevVert < 0 Then iPrevVert += UpperLimit + 1
            OuterLoopVPrev = my2DPoly.GetPoint(iPrevVert)

            iDPrevVert = iVert - 2
            If iDPrevVert < 0 Then iDPrevVert += UpperLimit + 1
            OuterLoopVCurr = my2DPoly.GetPoint(iDPrevVert)

            'setup other outer loop points, which scroll with the outer loop
            iCurrVert = iVert - 1
            If iCurrVert < 0 Then
                iCurrVert += UpperLimit + 1
            ElseIf iCurrVert > UpperLimit Then
                iCurrVert -= (UpperLimit + 1)
            End If
            dCurrVert = iVert
            If dCurrVert > UpperLimit Then dCurrVert -= (UpperLimit + 1)
            'setup arrays to point at outer loop points
            InnerLoopVPrev = my2DPoly.GetPoint(iCurrVert)
            InnerLoopVCurr = my2DPoly.GetPoint(dCurrVert)

            ' Example: with A(0,0), B(2,2), C(2,0), D(0,2) at iVert 3, segment A-B meets segment
            ' C-D at (1,1). B moves to (1,1), C is dropped, and the kit records index 2 with
            ' distance 1.414 from A, leaving the triangle A, (1,1), D.
            If LinesCross(OuterLoopVPrev, OuterLoopVCurr, InnerLoopVPrev, InnerLoopVCurr, X12, Y12) Then
                myNumFound += 1
                'a simple twist has been located!
                If myRepKit Is Nothing Then myRepKit = New SimpleTwistCuts

                'extract magnitude between point 1 and the new crossing point
                myTempNum = (X12 - OuterLoopVPrev(0)) * (X12 - OuterLoopVPrev(0))
                myTempNum = myTempNum + (Y12 - OuterLoopVPrev(1)) * (Y12 - OuterLoopVPrev(1))
                myTempNum = Math.Sqrt(myTempNum)
                'log the magnitude of forcibly moving the new crossing point away from the last point and log the iVert of the crossing point
                myRepKit.RepIndex(myNumFound - 1) = iCurrVert
                ' RepDist is the distance from vertex i-3 to the crossing point; DisentangleVH
                ' uses it to move the matching 3D vertex.
                myRepKit.RepDist(myNumFound - 1) = myTempNum
                'force the previous coord into the crosspoint
                my2DPoly.X(iDPrevVert) = X12
                my2DPoly.Y(iDPrevVert) = Y12
                'force the poly to drop the crossed coordinate
                my2DPoly.DropCoord(iCurrVert)
                'drop the poly limit regardless of where the crossing point is
                UpperLimit -= 1
            Else
                ' After a cut the index does not advance, so the shortened outline is checked
                ' again at the same place. UpperLimit falls by one for each cut, which also bounds
                ' the loop.
                iVert += 1
            End If
        Loop

        Return myRepKit

    End Function

    ''' <summary>
    ''' The determinant of three vectors is their scalar triple product. It is zero when the three
    ''' vectors, taken from the origin, lie in one plane. Reads vertices startIndex to startIndex +
    ''' 2.
    ''' </summary>
    Private Function Determ3(myVH As clsZPVertexHolder, startIndex As Long) As Single
        'returns the determinant of a set of three 3-dimensional surface coordinates starting at startIndex in myVH
        Dim a As Single
        Dim b As Single
        Dim C As Single
        Dim d As Single
        Dim e As Single
        Dim f As Single
        Dim g As Single
        Dim h As Single
        Dim i As Single

        a = myVH(startIndex, 0)
        b = myVH(startIndex + 1, 0)
        C = myVH(startIndex + 2, 0)
        d = myVH(startIndex, 1)
        e = myVH(startIndex + 1, 1)
        f = myVH(startIndex + 2, 1)
        g = myVH(startIndex, 2)
        h = myVH(startIndex + 1, 2)
        i = myVH(startIndex + 2, 2)

        Return (a * e * i) + (C * d * h) + (b * f * g) - ((C * e * g) + (a * f * h) + (b * d * i))
    End Function

    ''' <summary>
    ''' After the shift vertex 0 is the origin, so each triple (k, k+1, k+2) from k = 1 is tested
    ''' against a plane through vertex 0. The 0.00001 limit is absolute and grows with the cube of
    ''' the size. Example: offsets (1,0,0), (1,1,0), (0,1,0.001) give 0.001 and fail. Three or fewer
    ''' vertices always pass.
    ''' </summary>
    Private Function AllPointsCoPlanar(myVH As clsZPVertexHolder) As Boolean
        'evaluate whether all points in myVH are within a specified tolerance of the same plane
        Dim myNumVerts As Long
        Dim myMidVH As clsZPVertexHolder
        Dim vertTrack As Long
        Dim dimTrack As Short
        Dim myDeterm As Single

        'offset everything by the first coordinate so that all points lie relative to the origin
        myNumVerts = myVH.NumVerts
        myMidVH = New clsZPVertexHolder

        myDeterm = 0

        'offset the VH to origin
        For vertTrack = 0 To myNumVerts - 1
            For dimTrack = 0 To 2
                myMidVH(vertTrack, dimTrack) = myVH(vertTrack, dimTrack) - myVH(0, dimTrack)
            Next dimTrack
        Next vertTrack

        'test that everything lies in absolute zero plane
        For vertTrack = 1 To myNumVerts - 3
            myDeterm = Determ3(myMidVH, vertTrack)
            If myDeterm < 0.0 Then
                myDeterm = -myDeterm
            End If

            If myDeterm > 0.00001 Then
                'points are not coplanar
                Return False
            End If
        Next vertTrack

        'all coordinates are coplanar
        Return True
    End Function

    ''' <summary>
    ''' Returns a compass bearing in degrees, measured clockwise from +Y: (0,1) gives 0, (1,0) gives
    ''' 90, (1,-1) gives 135 and (-1,1) gives 315. Results lie from 0 up to but not including 360;
    ''' coincident points give -1.
    ''' </summary>
    Private Function GetLineHeading(Point1() As Single, Point2() As Single) As Single
        Dim yVector As Single
        Dim xVector As Single
        Dim finalAngle As Single
        yVector = Point2(1) - Point1(1)
        xVector = Point2(0) - Point1(0)

        'return the normal heading from one XY point to another
        If xVector = 0 Then
            'point is directly vertical
            If yVector > 0 Then
                Return 0
            ElseIf yVector < 0 Then
                Return 180
            Else
                'line is too short to have a length
                DBGMSG("Polygon has two vertices at the same location.")
                Return -1
            End If

        ElseIf yVector = 0 Then
            'point is directly horizontal
            If xVector > 0 Then
                Return 90
            Else
                Return 270
            End If

        Else
            'any point that gets here has both an X component and a Y component
            If xVector > 0 AndAlso yVector > 0 Then
                'in quadrant 1
                finalAngle = Math.Atan(xVector / yVector)
            ElseIf xVector > 0 AndAlso yVector < 0 Then
                'in quadrant 2
                yVector = -yVector
                finalAngle = Math.PI / 2 + Math.Atan(yVector / xVector)
            ElseIf xVector < 0 AndAlso yVector < 0 Then
                'in quadrant3
                yVector = -yVector
                xVector = -xVector
                finalAngle = Math.PI + Math.Atan(xVector / yVector)
            ElseIf xVector < 0 AndAlso yVector > 0 Then
                'in quadrant 4
                xVector = -xVector
                finalAngle = Math.PI / 2 * 3 + Math.Atan(yVector / xVector)
            End If

            'convert finalangle into degrees
            finalAngle = finalAngle * (180 / Math.PI)
            Return finalAngle
        End If
    End Function

    Private Function Area2DPoly(my2DPoly As clsFlatPolygon, Optional RunTot As Single = -1) As Single
        Dim myLimit As Integer
        Dim myVert As Long
        Dim Coord0() As Single
        Dim Coord1() As Single
        Dim Coord2() As Single
        Dim NewPoly As clsFlatPolygon

        myLimit = my2DPoly.NumVerts - 1

        ' -1 means the turning total is not known yet and is computed here; any other value is
        ' taken as the total already found.
        If RunTot = -1 Then
            'do processing
            RunTot = 0

            Dim myDiff As Single
            ReDim Coord0(0 To 1)
            ReDim Coord1(0 To 1)
            ReDim Coord2(0 To 1)

            'build the running total
            For myVert = 0 To myLimit
                'setup coordinate
                Coord1 = my2DPoly.GetPoint(myVert)
                If myVert = 0 Then
                    'use the final coordinate
                    Coord0 = my2DPoly.GetPoint(myLimit)
                Else
                    'use the previous coordinate
                    Coord0 = my2DPoly.GetPoint(myVert - 1)
                End If
                If myVert = myLimit Then
                    'use the first coordinate
                    Coord2 = my2DPoly.GetPoint(0)
                Else
                    'use the next coordinate
                    Coord2 = my2DPoly.GetPoint(myVert + 1)
                End If

                'add the difference between the angles created to the running total
                myDiff = GetLineHeading(Coord1, Coord2) - GetLineHeading(Coord0, Coord1)
                ' Folding the change into -180 to 180 gives the turn at this vertex, positive to
                ' the right. Example: headings 350 then 10 give -340, folded to +20.
                If myDiff > 180 Then
                    myDiff = myDiff - 360
                ElseIf myDiff < -180 Then
                    myDiff = myDiff + 360
                End If
                RunTot += myDiff
            Next myVert
        Else
            'use value passed into the function - used when recursively called within the function to avoid repetition
        End If

        'given the direction of the polygon, create a new one to feed into the
        'internal polygon calculation function
        NewPoly = New clsFlatPolygon
        ' A positive total means a clockwise outline, which is reversed so that
        ' PlanAreaComplexShape always receives anticlockwise order. A new polygon is built, so the
        ' caller's polygon is left as it was.
        If RunTot > 0 Then
            For myVert = 0 To myLimit
                NewPoly.AddCoord(my2DPoly.X(myLimit - myVert), my2DPoly.Y(myLimit - myVert))
            Next myVert
        Else
            For myVert = 0 To myLimit
                NewPoly.AddCoord(my2DPoly.X(myVert), my2DPoly.Y(myVert))
            Next myVert
        End If

        Return PlanAreaComplexShape(NewPoly)
    End Function

    ''' <summary>
    ''' Ear clipping: repeatedly finds an ear, adds its triangle and drops the ear vertex, so the
    ''' polygon passed in is consumed. It expects the anticlockwise order that Area2DPoly supplies.
    ''' </summary>
    Private Function PlanAreaComplexShape(my2DPoly As clsFlatPolygon) As Single
        'given a 2D Polygon, calculate its area
        Dim EarFound As Boolean
        Dim EarNum As Long
        Dim LastIndex As Long
        Dim VPrev() As Single
        Dim VEar() As Single
        Dim VNext() As Single
        Dim myArea As Single
        ReDim VPrev(0 To 1)
        ReDim VEar(0 To 1)
        ReDim VNext(0 To 1)

        myArea = 0
        ' Triangles are cut while more than three vertices remain; the last three form the final
        ' triangle below.
        Do While (my2DPoly.NumVerts > 3)
            'find an ear and break it off
            LastIndex = my2DPoly.NumVerts - 1
            For EarNum = 0 To LastIndex
                EarFound = IsPolygonEar(my2DPoly, EarNum, False)
                If EarFound Then
                    'an ear has been located
                    Exit For
                End If
            Next EarNum
            ' If no ear is found even after a purge, 0 is returned and the area summed so far is
            ' discarded. If the purge leaves fewer than three vertices, the area summed so far is
            ' returned.
            If Not EarFound Then
                'an ear could not be identified
                'before concluding that it is time to panic: purge any redundant coordinates and try again
                my2DPoly.PurgeRedundant(0.001)
                LastIndex = my2DPoly.NumVerts - 1
                If LastIndex < 2 Then
                    If myArea <= 0 Then
                        DBGMSG("A negative area was calculated for a polygon.")
                    End If
                    Return myArea
                End If
                'now repeat the ear scan
                For EarNum = 0 To LastIndex
                    EarFound = IsPolygonEar(my2DPoly, EarNum, False)
                    If EarFound Then
                        'an ear has been located
                        Exit For
                    End If
                Next EarNum
                'if an ear still cannot be found then it is time to give up
                If Not EarFound Then
                    'an ear could not be identified
                    DBGMSG("Unable to analyse polygon.")
                    Return 0
                End If
            End If

            'an ear has been generated
            VEar(0) = my2DPoly.X(EarNum)
            VEar(1) = my2DPoly.Y(EarNum)

            If EarNum = 0 Then
                'use the last coordinate
                VPrev(0) = my2DPoly.X(LastIndex)
                VPrev(1) = my2DPoly.Y(LastIndex)
            Else
                'use the previous coordinate
                VPrev(0) = my2DPoly.X(EarNum - 1)
                VPrev(1) = my2DPoly.Y(EarNum - 1)
            End If

            If EarNum = LastIndex Then
                'use the first index
                VNext(0) = my2DPoly.X(0)
                VNext(1) = my2DPoly.Y(0)
            Else
                'use the next index
                VNext(0) = my2DPoly.X(EarNum + 1)
                VNext(1) = my2DPoly.Y(EarNum + 1)
            End If

            myArea += TriangleAreaFromCoords(VPrev, VEar, VNext)

            'drop the vertex and decrement the number of points remaining
            my2DPoly.DropCoord(EarNum)

        Loop

        If my2DPoly.NumVerts = 3 Then
            VPrev(0) = my2DPoly.X(0)
            VPrev(1) = my2DPoly.Y(0)
            VEar(0) = my2DPoly.X(1)
            VEar(1) = my2DPoly.Y(1)
            VNext(0) = my2DPoly.X(2)
            VNext(1) = my2DPoly.Y(2)

            myArea += TriangleAreaFromCoords(VPrev, VEar, VNext)
        End If

        If myArea <= 0 Then
            DBGMSG("A negative area was calculated for a polygon.")
        End If

        Return myArea

    End Function

    ''' <summary>
    ''' The result depends only on the line, not on the order of its points. 1 means below the line,
    ''' or at a smaller X for a vertical line, and 3 means above it or at a larger X. 2 means
    ''' exactly on it, with no tolerance.
    ''' </summary>
    Private Function CompareCoordToLine(myEq() As Single, myX As Single, myY As Single) As Long
        'compare a coordinate to see if it is on the line, to the "left" of the line or to the "right" of the line
        'when the line has the coordinates P1 and P2, then moving from P1 to P2, "left" refers to the left ear of a creature laying in direction (P2-P1)
        'think of an arrow head. "left" refers to inside the arrow head, "right" refers to outside the arrow head, "inside" refers to the stick

        'ON LINE SCANS: on a line == 2, determined by whether the myY value == the equation confirmation y
        'ON LEFT SCANS: on our left == 1, determined if the myY value < the equation confirmation y
        'ON RIGHT SCANS: on our right == 3, determined if the myY value > the equation confirmation y

        If myEq(2) = 1 Then
            'perpendicular line
            'ON LINE condition: EXACTLY X = C
            If myX = myEq(0) Then
                'on the line
                Return 2
            ElseIf myX < myEq(0) Then
                'on our left
                Return 1
            Else
                'on our right
                Return 3
            End If

        Else
            'regular line, compared with (mx + c)
            If myEq(0) * myX + myEq(1) = myY Then
                'on the line
                Return 2
            ElseIf myEq(0) * myX + myEq(1) > myY Then
                'on our left
                Return 1
            Else
                'on our right
                Return 3
            End If
        End If

    End Function

    ''' <summary>
    ''' Example: (0,0), (4,0), (0,3) give 0.5 x (0 + 12 + 0) = 6. The sign is dropped, so the order
    ''' of the corners does not matter.
    ''' </summary>
    Private Function TriangleAreaFromCoords(c1() As Single, c2() As Single, c3() As Single) As Single
        'work out the area of a triangle purely from the coords
        'A = 1/2 (x1(y2 - y3) + x2(y3 - y1) + x3(y1 - y2))
        Dim t1 As Single
        Dim t2 As Single
        Dim T3 As Single
        Dim FinalArea As Single

        t1 = c1(0) * (c2(1) - c3(1))
        t2 = c2(0) * (c3(1) - c1(1))
        T3 = c3(0) * (c1(1) - c2(1))

        FinalArea = 0.5 * (t1 + t2 + T3)
        'returns result in source units^2

        If -FinalArea > FinalArea Then
            Return -FinalArea
        Else
            Return FinalArea
        End If

    End Function

    ''' <summary>
    ''' Quaternions are stored as {w, x, y, z}. The product is not commutative, so the order of the
    ''' arguments matters.
    ''' </summary>
    Private Function HamiltonProduct(quad1() As Single, quad2() As Single) As Single()
        'multiply two quaternions together
        Dim a1 As Single
        Dim b1 As Single
        Dim C1 As Single
        Dim d1 As Single
        Dim a2 As Single
        Dim b2 As Single
        Dim C2 As Single
        Dim d2 As Single

        Dim work0 As Single
        Dim work1 As Single
        Dim work2 As Single
        Dim work3 As Single
        Dim final(3) As Single

        'make it quicker than extracting references from the function call thousands of times
        a1 = quad1(0)
        b1 = quad1(1)
        C1 = quad1(2)
        d1 = quad1(3)
        a2 = quad2(0)
        b2 = quad2(1)
        C2 = quad2(2)
        d2 = quad2(3)

        work0 = (a1 * a2) - (b1 * b2) - (C1 * C2) - (d1 * d2)
        work1 = (a1 * b2) + (b1 * a2) + (C1 * d2) - (d1 * C2)
        work2 = (a1 * C2) - (b1 * d2) + (C1 * a2) + (d1 * b2)
        work3 = (a1 * d2) + (b1 * C2) - (C1 * b2) + (d1 * a2)

        final(0) = work0
        final(1) = work1
        final(2) = work2
        final(3) = work3

        Return final
    End Function


#End Region

    ' == == == == == == == == == == == == == == ==
#Region "Flat Surfaces (VHs)"

    ''' <summary>
    ''' Returns {orientation, inclination} in degrees for the plane through the corner that
    ''' TipLargestTriangle picks. Inclination is the angle between the normal and +Z: 0 when the
    ''' normal points straight up, 180 when it points straight down. Orientation is measured from +Y
    ''' towards +X and lies between -90 and 270. When n2 is 0 and n1 is not, the division gives
    ''' infinity and Atan returns plus or minus 90.
    ''' </summary>
    Private Function JustAngles(myVH As clsZPVertexHolder) As Single()
        'Given a vertex holder with a flat surface across it, identify the orientation (from north) and inclination (from horizontal) of said surface
        Dim FinalArray() As Single
        Dim max3 As Long
        Dim IndPrev As Long
        Dim IndNext As Long

        'X coordinates
        Dim Vprev1 As Single
        Dim Vnow1 As Single
        Dim Vnext1 As Single
        'Y coordinates
        Dim Vprev2 As Single
        Dim Vnow2 As Single
        Dim Vnext2 As Single
        'Z coordinates
        Dim Vprev3 As Single
        Dim Vnow3 As Single
        Dim Vnext3 As Single

        Dim n1 As Single
        Dim n2 As Single
        Dim n3 As Single

        Dim FinInclin As Single
        Dim FinOrient As Single

        'setup three index values based upon the tip area
        ReDim FinalArray(1)
        max3 = myVH.TipLargestTriangle

        IndPrev = max3 - 1
        If IndPrev < 0 Then IndPrev = myVH.NumVerts - 1
        IndNext = max3 + 1
        If IndNext = myVH.NumVerts Then IndNext = 0

        'read the coordinates of the three points
        Vprev1 = myVH(IndPrev, 0)
        Vnow1 = myVH(max3, 0)
        Vnext1 = myVH(IndNext, 0)
        Vprev2 = myVH(IndPrev, 1)
        Vnow2 = myVH(max3, 1)
        Vnext2 = myVH(IndNext, 1)
        Vprev3 = myVH(IndPrev, 2)
        Vnow3 = myVH(max3, 2)
        Vnext3 = myVH(IndNext, 2)

        'try varying the points if the determinant of the three points ends up being 0
        If Vprev1 * Vnow2 * Vnext3 + Vprev2 * Vnow3 * Vnext1 + Vprev3 * Vnow1 * Vnext2 - Vprev3 * Vnow2 * Vnext1 - Vprev2 * Vnow1 * Vnext3 - Vprev1 * Vnow3 * Vnext2 = 0 Then
            ' n1 to n3 do not change when all three points are shifted by the same amount, so
            ' these shifts leave the normal as it was.
            Vprev1 += 1
            Vnow1 += 1
            Vnext1 += 1
            If Vprev1 * Vnow2 * Vnext3 + Vprev2 * Vnow3 * Vnext1 + Vprev3 * Vnow1 * Vnext2 - Vprev3 * Vnow2 * Vnext1 - Vprev2 * Vnow1 * Vnext3 - Vprev1 * Vnow3 * Vnext2 = 0 Then
                Vprev2 += 1
                Vnow2 += 1
                Vnext2 += 1
                If Vprev1 * Vnow2 * Vnext3 + Vprev2 * Vnow3 * Vnext1 + Vprev3 * Vnow1 * Vnext2 - Vprev3 * Vnow2 * Vnext1 - Vprev2 * Vnow1 * Vnext3 - Vprev1 * Vnow3 * Vnext2 = 0 Then
                    Vprev3 += 1
                    Vnow3 += 1
                    Vnext3 += 1
                End If
            End If
        End If

        'setup the formula for getting the normal from the three points
        n1 = Vnow2 * Vnext3 + Vprev2 * Vnow3 + Vprev3 * Vnext2 - Vprev3 * Vnow2 - Vprev2 * Vnext3 - Vnow3 * Vnext2
        ' n is the cross product (now - prev) x (next - prev).
        n2 = Vprev1 * Vnext3 + Vnow3 * Vnext1 + Vprev3 * Vnow1 - Vprev3 * Vnext1 - Vnow1 * Vnext3 - Vprev1 * Vnow3
        n3 = Vprev1 * Vnow2 + Vprev2 * Vnext1 + Vnow1 * Vnext2 - Vnow2 * Vnext1 - Vprev2 * Vnow1 - Vprev1 * Vnext2

        'handle orientation first
        If n1 = 0 Then
            If n2 > 0 Then
                FinOrient = 0
            Else
                FinOrient = Math.PI
            End If
        Else
            'orientation is simple trig based on coords
            FinOrient = Math.Atan(n1 / n2)
            If n2 < 0 Then
                'two quadrants will do a dirty on the angle... adjust accordingly
                FinOrient = FinOrient + Math.PI
            End If
        End If

        'normalise n3 to find the inclination
        FinInclin = n3 / Hypot(n1, n2, n3)
        FinInclin = Math.Acos(FinInclin)

        'convert it from radians to degrees
        FinOrient = FinOrient * (180 / Math.PI)
        FinInclin = FinInclin * (180 / Math.PI)
        FinalArray(0) = FinOrient
        FinalArray(1) = FinInclin

        Return FinalArray
    End Function

    Private Function RadFromDeg(deg As Single) As Single
        'convert degrees to radians for trig functions
        Return deg * (Math.PI / 180)
    End Function

    ''' <summary>
    ''' Returns (sin i sin o, sin i cos o, cos i) for inclination i and orientation o, matching
    ''' JustAngles' convention. Example: inclination 0 gives (0,0,1); inclination 90 with
    ''' orientation 0 gives (0,1,0).
    ''' </summary>
    Private Function UnitVectorFromDegAngles(Orient As Single, Inclin As Single) As Single()
        'return a simple unit vector from {0,0,0} specified by the orientation and inclination in degrees of a surface
        'returns a single array in the format {X,Y,Z}

        Dim newX As Single
        Dim newY As Single
        Dim newZ As Single
        Dim XYPlaneLength As Single

        Inclin = RadFromDeg(Inclin + 90)
        Orient = RadFromDeg(Orient)

        'resolve down into a 2-D problem of X and Y first
        XYPlaneLength = (-(Math.Cos(Inclin)))
        newZ = Math.Sin(Inclin)
        newY = XYPlaneLength * Math.Cos(Orient)
        newX = XYPlaneLength * Math.Sin(Orient)

        Return {newX, newY, newZ}
    End Function

    ''' <summary>
    ''' Lays the outline flat while keeping edge lengths. A normal exactly along Z keeps X and Y as
    ''' they are. Any other normal shifts vertex 0 to the origin and rotates every vertex about an
    ''' axis in the XY plane, so vertex 0 maps to (0,0). The distance checks only send debug
    ''' messages, and the coordinates are kept either way.
    ''' </summary>
    Private Function TwoDPolyFromVH(myVH As clsZPVertexHolder) As clsFlatPolygon
        'convert the geometry of a V-H that is (at least approx CoPlanar) to two dimensions
        Dim UpperLimit As Long
        Dim myTempArr() As Single
        Dim UnitVector() As Single
        Dim myFlatPolygon As clsFlatPolygon
        Dim myVerts As Long

        UpperLimit = myVH.NumVerts - 1
        myFlatPolygon = New clsFlatPolygon

        'get angles
        myTempArr = JustAngles(myVH)
        UnitVector = UnitVectorFromDegAngles(myTempArr(0), myTempArr(1))

        ' The comparison is exact, so a floor tilted even by a rounding amount takes the rotation
        ' path, whose output is relative to vertex 0 rather than in absolute X and Y.
        If UnitVector(2) = 1 OrElse UnitVector(2) = -1 Then
            'the surface is already flat and does not need to be lowered
            For myVerts = 0 To UpperLimit
                myFlatPolygon.X(myVerts) = myVH.Coord(myVerts, 0)
                myFlatPolygon.Y(myVerts) = myVH.Coord(myVerts, 1)
            Next myVerts

        Else

            'angles will be requested via the function above in plenty, and will not be consistent if the same "no real geometry" condition holds
            'but we are aware of this and retractions will happen later, ensuring that what comes out the other end will have geometry
            Dim mySafeVH As New clsZPVertexHolder
            mySafeVH.CopyVH(myVH, myVH.Coord(0, 0), myVH.Coord(0, 1), myVH.Coord(0, 2))

            'half the angle of deviation
            Dim angleHalf As Single
            ' The quaternion below halves this angle again, so the rotation turns through the
            ' arccosine of the normal's Z component. Example: a normal Z of 0.5 gives 60 degrees.
            angleHalf = Math.Acos(UnitVector(2))
            'rotation axis
            Dim AxisX As Single
            Dim AxisY As Single
            Dim AxisZ As Single
            Dim barX As Single = UnitVector(1)
            Dim barY As Single = UnitVector(0)
            Dim barTotal As Single = Hypot(barX, barY)
            'ensure that the unit vector is consistent, as the vectors are being normalised
            AxisX = (barX / barTotal)
            ' The normalised axis (uy, -ux) is at right angles to the normal's horizontal part.
            ' AxisZ is never assigned, so it stays 0 and the axis lies in the XY plane.
            AxisY = -(barY / barTotal)
            'define the rotation quaternion
            Dim Rotation As Single = angleHalf
            Dim iKoeff As Single
            Dim jKoeff As Single
            Dim kKoeff As Single
            Dim aKoeff As Single
            iKoeff = AxisX * Math.Sin(Rotation / 2)
            jKoeff = AxisY * Math.Sin(Rotation / 2)
            kKoeff = AxisZ * Math.Sin(Rotation / 2)
            aKoeff = Math.Cos(Rotation / 2)
            'establish both versions of the unit rotation quaternion
            Dim UnitRotQATU0() As Single = {aKoeff, iKoeff, jKoeff, kKoeff}
            Dim UnitRotQATU0Rev() As Single = {aKoeff, -iKoeff, -jKoeff, -kKoeff}

            'key new point for reflection
            myFlatPolygon.AddCoord(0, 0)

            Dim myQATU0 As Single()
            Dim myQATUNext As Single()

            'force all following points to be flattened
            For myVerts = 1 To UpperLimit
                'build the test quaternion for point myVerts
                myQATU0 = {0, mySafeVH.Coord(myVerts, 0), mySafeVH.Coord(myVerts, 1), mySafeVH.Coord(myVerts, 2)}
                'pass first two points
                myQATUNext = HamiltonProduct(UnitRotQATU0, myQATU0)
                ' The rotation is q times p times the conjugate of q; q has unit length, so its
                ' conjugate is its inverse.
                myQATUNext = HamiltonProduct(myQATUNext, UnitRotQATU0Rev)
                'evaluate the reflected quat for validity
                If Not IsWithin(0.00001, myQATUNext(0), 0) Then
                    If Not IsWithin(0.001, myQATUNext(0), 0) Then
                        'quat has a real element significantly different from zero... fail
                        DBGMSG("Ham failure")
                    Else
                        'quat has a real element close enough to zero that it is acceptable... note error
                        DBGMSG("Suspicious Ham")
                    End If
                ElseIf Not IsWithin(0.00001, myQATUNext(3), 0) Then
                    If Not IsWithin(0.001, myQATUNext(3), 0) Then
                        'quat has a Z element significantly different from zero... fail
                        DBGMSG("Ham failure")
                    Else
                        'quat has a Z element close enough to zero that it is acceptable... note error
                        DBGMSG("Suspicious Ham")
                    End If
                End If
                'save X and Y, ignoring Z since it should be pinned at zero by the maths
                myFlatPolygon.AddCoord(myQATUNext(1), myQATUNext(2))
                'check that this has actually done a conversion
                Dim mySepSafeVH As Single
                ' Rotation keeps distances, so each flat edge, and each distance to vertex 0,
                ' should match the 3D value within 0.01.
                mySepSafeVH = mySafeVH.Separation(myVerts, myVerts - 1)
                If mySepSafeVH < 0 Then mySepSafeVH = -mySepSafeVH
                Dim mySepFP As Single
                mySepFP = myFlatPolygon.Separation(myVerts, myVerts - 1)
                If mySepFP < 0 Then mySepFP = -mySepSafeVH
                If Not IsWithin(0.01, mySepSafeVH, mySepFP) Then
                    'the vertices should be the same distance apart...
                    DBGMSG("2D vertex failure type 1")
                End If
                'check that the geometry matches the root vertex
                mySepSafeVH = mySafeVH.Separation(myVerts, 0)
                If mySepSafeVH < 0 Then mySepSafeVH = -mySepSafeVH
                mySepFP = myFlatPolygon.Separation(myVerts, 0)
                If mySepFP < 0 Then mySepFP = -mySepSafeVH
                If Not IsWithin(0.01, mySepSafeVH, mySepFP) Then
                    'the vertices should be the same distance apart...
                    DBGMSG("2D vertex failure type 2")
                End If
            Next

        End If

        Return myFlatPolygon
    End Function

#End Region

    ''' <summary>
    ''' Repeats until a pass finds nothing. Each pass rebuilds the flat copy and cuts simple twists,
    ''' and only when none were found does it cut big twists. Every cut is mirrored on the 3D
    ''' vertices and followed by a purge. Afterwards the turning total of the flat outline must lie
    ''' within 0.1 of +360 or -360. Returns False when it does not, and True otherwise. jumpOut only
    ''' changes the debug message.
    ''' </summary>
    Private Function DisentangleVH(ByRef myVH As clsZPVertexHolder, jumpOut As Boolean) As Boolean
        'if jumpOut is true then give up if you cannot analyse the polygon
        Dim lng_AnyRetract As Boolean
        Dim myRepKit As SimpleTwistCuts
        Dim myBigRepKit As clsBigTwistCuts
        Dim UpperLimit As Integer
        Dim RunTot As Single
        Dim VPrevX() As Single
        Dim VPrevY() As Single
        Dim VNextX() As Single
        Dim myDiff As Single
        Dim myIndex As Long
        Dim myIndex2 As Long
        Dim myVerts As Long

        'make sure that the vertex holder has its own 2D surface
        If myVH.TwoDPoly.NumVerts < 1 Then
            'the vh yet has not had its own 2D surface handled
            Dim FPTemp As clsFlatPolygon
            FPTemp = TwoDPolyFromVH(myVH)

            myVH.TwoDPoly = FPTemp

            If FPTemp Is Nothing Then
                'couldn't set a 2D surface for it... give up
                If Not AllPointsCoPlanar(myVH) Then
                    DBGMSG("Not all points are coplanar for VH.")
                    Return False
                Else
                    DBGMSG("Failed to interpret TBD room geometry.")
                    Return False
                End If
            End If
        End If

        'do intermediary repairs on the coordinates
        lng_AnyRetract = True
        ' Each repair changes the 3D vertices, so the flat copy is regenerated at the start of
        ' every pass.
        Do While lng_AnyRetract
            lng_AnyRetract = False

            'regenerate the two dimensional version required of the surface
            myVH.TwoDPoly = TwoDPolyFromVH(myVH)
            UpperLimit = myVH.TwoDPoly.NumVerts - 1

            'remove simple twists
            'run the two loop sequence until no extra projections have been extinguished by the retraction process
            myRepKit = New SimpleTwistCuts
            myRepKit = CutOffSimpleTwists(myVH.TwoDPoly, UpperLimit)
            If Not myRepKit Is Nothing Then
                'at least one simple twist has been cut and a repair kit was issued
                UpperLimit = UpperLimit - (myRepKit.KitSize() + 1)
                DBGMSG("Had to untangle a surface to get the area")

                For myIndex = 0 To myRepKit.KitSize()
                    ' The 2D cut moved vertex RepIndex - 1 onto the crossing point, which lies on
                    ' the line from its predecessor through it. Moving the 3D vertex RepDist from
                    ' its predecessor along the same direction mirrors that move. When RepIndex is
                    ' 0, RelocateVertex wraps the index -1 to the last vertex.
                    myVH.RelocateVertex(myRepKit.RepIndex(myIndex) - 1, myRepKit.RepDist(myIndex))
                    ' Dropping RepIndex mirrors the DropCoord in CutOffSimpleTwists, so the 3D
                    ' vertex order stays in step with the flat copy. Entries are applied in the
                    ' order they were recorded, which matches the order of the 2D drops.
                    myVH.DropVertex(myRepKit.RepIndex(myIndex))
                Next myIndex

                'drop any existing redundant
                myVH.PurgeRedundant(False, 0.0001)

                lng_AnyRetract = True
            Else
                'remove big twists
                'run the two loop sequence until no extra projections have been extinguished by the retraction process
                myBigRepKit = New clsBigTwistCuts
                ' Big twists are only sought in a pass that found no simple twist.
                myBigRepKit = CutOffBigTwists(myVH.TwoDPoly, UpperLimit)
                'cut off the big twist projection if present
                If Not myBigRepKit Is Nothing Then
                    'a big twist has been identified by the rigorous protocol
                    DBGMSG("INFO: Big twist.")

                    For myIndex = 0 To myBigRepKit.KitSize()
                        myVH.RelocateVertex(myBigRepKit.RepIndex(myIndex), myBigRepKit.RepDist(myIndex))
                        For myIndex2 = 0 To myBigRepKit.SevIndex(myIndex)
                            ' Each entry removes SevIndex + 1 vertices, all at the same position,
                            ' because each drop shifts the rest down. Scrolling turns a position
                            ' past the end into vertex 0.
                            myVH.DropVertex(myBigRepKit.RepIndex(myIndex) + 1, True)
                        Next myIndex2
                    Next myIndex

                    'drop any existing redundant coords
                    myVH.PurgeRedundant(False, 0.0001)

                    lng_AnyRetract = True
                End If
            End If

        Loop

        'test whether the surface can be fully definitively orientated in-plane
        myVH.TwoDPoly = TwoDPolyFromVH(myVH)
        ' When fewer than three vertices remain this returns True, so callers check the count
        ' themselves.
        If myVH.NumVerts < 3 Then
            'too few vertices remain for the orientation test, so there is nothing further to check
            Return True
        End If

        RunTot = 0
        ReDim VPrevX(0 To 1)
        ReDim VNextX(0 To 1)
        ReDim VPrevY(0 To 1)

        UpperLimit = myVH.TwoDPoly.NumVerts - 1

        'build the running total
        For myVerts = 0 To UpperLimit
            'setup coordinate
            VNextX = myVH.TwoDPoly.GetPoint(myVerts)
            If myVerts = 0 Then
                'use the final coordinate
                VPrevX = myVH.TwoDPoly.GetPoint(UpperLimit)
            Else
                'use the previous coordinate
                VPrevX = myVH.TwoDPoly.GetPoint(myVerts - 1)
            End If
            If myVerts = UpperLimit Then
                'use the first coordinate
                VPrevY = myVH.TwoDPoly.GetPoint(0)
            Else
                'use the next coordinate
                VPrevY = myVH.TwoDPoly.GetPoint(myVerts + 1)
            End If

            'add the difference between the angles created to the running total
            myDiff = GetLineHeading(VNextX, VPrevY) - GetLineHeading(VPrevX, VNextX)
            If myDiff > 180 Then
                myDiff = myDiff - 360
            ElseIf myDiff < -180 Then
                myDiff = myDiff + 360
            End If
            RunTot += myDiff

        Next myVerts

        ' A single loop that does not cross itself turns through +360, clockwise in
        ' GetLineHeading's convention, or -360. A figure-eight sums to 0 and fails. A total of
        ' exactly 0 is tested against -360.
        If RunTot > 0 Then
            '360 degrees of change
            If Not IsWithin(0.1, RunTot, 360) Then
                If AllPointsCoPlanar(myVH) Then
                    'this is only a problem if it is indeed a flat surface
                    If jumpOut Then
                        DBGMSG("Unable to analyse polygon, jumping out!")
                    Else
                        DBGMSG("Unable to analyse polygon.")
                    End If
                    Return False
                Else
                    DBGMSG("Surface coordinates are not coplanar.")
                    Return False
                End If
            End If
        Else
            '-360 degrees of change
            If Not IsWithin(0.1, RunTot, -360) Then
                If AllPointsCoPlanar(myVH) Then
                    'this is only a problem if it is indeed a flat surface
                    If jumpOut Then
                        DBGMSG("Unable to analyse polygon, jumping out!")
                    Else
                        DBGMSG("Unable to analyse polygon.")
                    End If
                    Return False
                Else
                    DBGMSG("Surface coordinates are not coplanar.")
                    Return False
                End If
            End If
        End If

        'the running total must be +/-360 degrees for a single closed loop
        'if the number is other than this, then it cannot analyse the surface because there is an unacceptable geometry, or the coords have been rounded badly and a hole or a spike is obscured
        Return True

    End Function

    Private Function IsPolygonEar(my2DPoly As clsFlatPolygon, myVertNo As Long, allowContact As Boolean) As Boolean
        Dim VPrev() As Single
        Dim VEar() As Single
        Dim VNext() As Single
        ReDim VPrev(0 To 1)
        ReDim VEar(0 To 1)
        ReDim VNext(0 To 1)
        Dim UpperLimit As Long

        'if a coordinate passes all criteria below, then it is an ear
        '1... is a reflex crowstep
        '2... has no other coordinate inside the triangle formed with its neighbours
        'EXCEPTION: if allowContact is set, a coordinate lying exactly on one of the triangle's lines also counts as outside

        UpperLimit = my2DPoly.NumVerts - 1

        'ESTABLISH A BASIC CROWSTEP
        'GENERATE VECTOR COORDS
        If myVertNo = 0 Then
            'use the last coordinate
            VPrev(0) = my2DPoly.X(UpperLimit)
            VPrev(1) = my2DPoly.Y(UpperLimit)
        Else
            'use the previous coordinate
            VPrev(0) = my2DPoly.X(myVertNo - 1)
            VPrev(1) = my2DPoly.Y(myVertNo - 1)
        End If
        'retrieve current coordinate
        VEar(0) = my2DPoly.X(myVertNo)
        VEar(1) = my2DPoly.Y(myVertNo)
        If myVertNo = UpperLimit Then
            'use the first index
            VNext(0) = my2DPoly.X(0)
            VNext(1) = my2DPoly.Y(0)
        Else
            'use the next index
            VNext(0) = my2DPoly.X(myVertNo + 1)
            VNext(1) = my2DPoly.Y(myVertNo + 1)
        End If

        Dim myDiff As Single
        'get line type
        myDiff = GetLineHeading(VEar, VNext) - GetLineHeading(VPrev, VEar)
        If myDiff > 180 Then
            myDiff = myDiff - 360
        ElseIf myDiff < -180 Then
            myDiff = myDiff + 360
        End If

        ' myDiff is the turn at this vertex, positive to the right. A straight continuation or an
        ' exact reversal is accepted at once. A right turn is rejected, since in the anticlockwise
        ' order that Area2DPoly supplies it is a reflex corner. Left turns go on to the
        ' containment test.
        If myDiff = -180 OrElse myDiff = 0 OrElse myDiff = 180 Then
            'up/down crowstep - this is bound to be an ear
            Return True

        ElseIf myDiff > 0 Then
            'non-reflex crowstep, this cannot be an ear
            Return False

        Else
            'coordinate is a reflex crowstep and is therefore a candidate for being an ear

            'VERIFY THAT NO OTHER COORDINATE LIES INSIDE THE TRIANGLE
            Dim EqPrevEar() As Single
            Dim EqEarNext() As Single
            Dim EqNextPrev() As Single
            'reference side of each line, taken from the opposite corner of the triangle
            Dim RefPrevEar As Long
            Dim RefEarNext As Long
            Dim RefNextPrev As Long

            'compute the equation of the three lines and the side the triangle lies on
            EqPrevEar = LineEquationFromPoints(VPrev, VEar)
            ' Each line's reference side is taken from the corner opposite it, so a point lies
            ' inside the triangle only when it is on the reference side of all three lines.
            RefPrevEar = CompareCoordToLine(EqPrevEar, VNext(0), VNext(1))
            EqEarNext = LineEquationFromPoints(VEar, VNext)
            RefEarNext = CompareCoordToLine(EqEarNext, VPrev(0), VPrev(1))
            EqNextPrev = LineEquationFromPoints(VNext, VPrev)
            RefNextPrev = CompareCoordToLine(EqNextPrev, VEar(0), VEar(1))

            Dim isUnderX As Long
            Dim iscrossX As Long
            Dim isOverX As Long

            'identify the range essential to the coordinate being discussed
            Dim iPrev As Long
            Dim iCurr As Long
            Dim iNext As Long
            If myVertNo = 0 Then
                iPrev = UpperLimit
                iCurr = 0
                iNext = 1
            ElseIf myVertNo = UpperLimit Then
                iPrev = UpperLimit - 1
                iCurr = UpperLimit
                iNext = 0
            Else
                iPrev = myVertNo - 1
                iCurr = myVertNo
                iNext = myVertNo + 1
            End If

            'establish test that every other coordinate must pass for this to be an ear
            Dim AllowIn As Boolean
            Dim eachIndex As Long
            ' Only the three triangle vertices are skipped, by index. Another vertex at the same
            ' position as one of the corners is still tested, and it lies on two of the lines.
            For eachIndex = 0 To UpperLimit
                If eachIndex <> iPrev AndAlso eachIndex <> iCurr AndAlso eachIndex <> iNext Then
                    'compare the state of inclusion of every coordinate not directly related to the line coordinates
                    isUnderX = CompareCoordToLine(EqPrevEar, my2DPoly.X(eachIndex), my2DPoly.Y(eachIndex))
                    iscrossX = CompareCoordToLine(EqEarNext, my2DPoly.X(eachIndex), my2DPoly.Y(eachIndex))
                    isOverX = CompareCoordToLine(EqNextPrev, my2DPoly.X(eachIndex), my2DPoly.Y(eachIndex))
                    'ensure that allow is false at start of each iteration
                    AllowIn = False

                    'the coordinate is outside the triangle if it falls on the far side of any line
                    If isUnderX <> RefPrevEar AndAlso (isUnderX <> 2 OrElse allowContact = True) Then
                        ' A point exactly on a line (code 2) counts as inside unless allowContact
                        ' is set; PlanAreaComplexShape always passes False.
                        AllowIn = True
                    ElseIf iscrossX <> RefEarNext AndAlso (iscrossX <> 2 OrElse allowContact = True) Then
                        AllowIn = True
                    ElseIf isOverX <> RefNextPrev AndAlso (isOverX <> 2 OrElse allowContact = True) Then
                        AllowIn = True
                    End If

                    If Not AllowIn Then
                        'a coordinate lies inside the triangle, so this coordinate is not an ear
                        Return False
                    End If
                End If
            Next eachIndex

            'the possibility of being an ear has survived the line criteria
            Return True
        End If

    End Function

End Module
