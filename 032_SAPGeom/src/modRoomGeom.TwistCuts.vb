Partial Module modRoomGeom

    ''' <summary>
    ''' Lays a (near) planar outline flat, keeping edge lengths. A horizontal outline keeps its X
    ''' and Y. Any other is shifted so vertex 0 is at the origin and rotated about a horizontal axis
    ''' until its normal points along Z, so vertex 0 maps to (0,0).
    ''' </summary>
    Function TwoDPolyFromVH(ByVal myVH As clsSGVertexHolder) As clsFlatPolygon
        Dim UpperLimit As Long = myVH.NumVerts - 1
        Dim myFlatPolygon As New clsFlatPolygon
        Dim myAngles() As Single = JustAngles(myVH)
        Dim UnitVector() As Single = UnitVectorFromDegAngles(myAngles(0), myAngles(1))

        If IsWithin(0.000001, Math.Abs(UnitVector(2)), 1) Then
            For v As Long = 0 To UpperLimit
                myFlatPolygon.AddCoord(myVH.Coord(v, 0), myVH.Coord(v, 1))
            Next
            Return myFlatPolygon
        End If

        Dim mySafeVH As New clsSGVertexHolder
        mySafeVH.CopyVH(myVH, myVH.Coord(0, 0), myVH.Coord(0, 1), myVH.Coord(0, 2))
        ' Rotation by the angle between the normal and Z, about the horizontal axis at right
        ' angles to the normal's horizontal part.
        Dim Rotation As Single = CSng(Math.Acos(Math.Max(-1.0F, Math.Min(1.0F, UnitVector(2)))))
        Dim barTotal As Single = Hypot(UnitVector(0), UnitVector(1))
        Dim AxisX As Single = UnitVector(1) / barTotal
        Dim AxisY As Single = -UnitVector(0) / barTotal
        Dim s As Single = CSng(Math.Sin(Rotation / 2))
        Dim a As Single = CSng(Math.Cos(Rotation / 2))
        Dim UnitRot() As Single = {a, AxisX * s, AxisY * s, 0}
        Dim UnitRotRev() As Single = {a, -AxisX * s, -AxisY * s, 0}

        myFlatPolygon.AddCoord(0, 0)
        For v As Long = 1 To UpperLimit
            Dim q() As Single = {0, mySafeVH.Coord(v, 0), mySafeVH.Coord(v, 1), mySafeVH.Coord(v, 2)}
            q = HamiltonProduct(HamiltonProduct(UnitRot, q), UnitRotRev)
            If Not IsWithin(0.001, q(3), 0) Then DBGMSG("2D vertex failure: " & myVH.ReportedName)
            myFlatPolygon.AddCoord(q(1), q(2))
        Next
        Return myFlatPolygon
    End Function

    ''' <summary>
    ''' Cuts simple twists out of the first Limit + 1 vertices: when segment (i-3, i-2) crosses
    ''' segment (i-1, i), vertex i-2 moves onto the crossing and vertex i-1 is dropped. Each cut is
    ''' logged in the kit (the dropped index and the distance from vertex i-3 to the crossing).
    ''' Returns Nothing when nothing was cut.
    ''' </summary>
    Function CutOffSimpleTwists(ByRef my2DPoly As clsFlatPolygon, ByVal Limit As Long) As SimpleTwistCuts
        Dim UpperLimit As Long = Limit
        Dim iVert As Long = 1
        Dim myRepKit As SimpleTwistCuts = Nothing
        Dim myNumFound As Long = 0
        Dim X12 As Single, Y12 As Single
        Do While iVert <= UpperLimit + 2
            If UpperLimit < 3 Then Exit Do
            Dim iPrev As Long = iVert - 3
            If iPrev < 0 Then iPrev += UpperLimit + 1
            Dim iDPrev As Long = iVert - 2
            If iDPrev < 0 Then iDPrev += UpperLimit + 1
            Dim iCurr As Long = iVert - 1
            If iCurr < 0 Then
                iCurr += UpperLimit + 1
            ElseIf iCurr > UpperLimit Then
                iCurr -= UpperLimit + 1
            End If
            Dim dCurr As Long = iVert
            If dCurr > UpperLimit Then dCurr -= UpperLimit + 1
            Dim P1() As Single = my2DPoly.GetPoint(iPrev)
            If LinesCross(P1, my2DPoly.GetPoint(iDPrev), my2DPoly.GetPoint(iCurr), my2DPoly.GetPoint(dCurr), X12, Y12) Then
                myNumFound += 1
                If myRepKit Is Nothing Then myRepKit = New SimpleTwistCuts
                myRepKit(myNumFound - 1) = iCurr
                myRepKit.RepDist(myNumFound - 1) = Hypot(X12 - P1(0), Y12 - P1(1))
                my2DPoly(iDPrev) = X12
                my2DPoly.Y(iDPrev) = Y12
                my2DPoly.DropCoord(iCurr)
                UpperLimit -= 1
            Else
                iVert += 1
            End If
        Loop
        Return myRepKit
    End Function

    ''' <summary>
    ''' Finds the first crossing between edge A-1→A and a later, non-adjacent edge BEnd→BEnd+1,
    ''' splits the outline there into two loops that both start at the crossing, tidies each with
    ''' CornerPrep and keeps the larger in my2DPoly. One crossing per call; Nothing when none.
    ''' </summary>
    Function CutOffBigTwists(ByRef my2DPoly As clsFlatPolygon, ByVal VLimit As Long) As clsBigTwistCuts
        Dim CrossX As Single, CrossY As Single
        For A As Long = 0 To VLimit - 2
            Dim BStart As Long = A - 1
            If BStart < 0 Then BStart = VLimit
            Dim APreStart() As Single = my2DPoly.GetPoint(BStart)
            Dim AStart() As Single = my2DPoly.GetPoint(A)
            For BEnd As Long = A + 1 To VLimit - 1
                If BEnd + 1 = BStart Then Continue For
                Dim BPoint1() As Single = my2DPoly.GetPoint(BEnd)
                Dim BPoint2() As Single = my2DPoly.GetPoint(BEnd + 1)
                If LinesCross(APreStart, AStart, BPoint1, BPoint2, CrossX, CrossY) Then
                    Dim myGoodPoly As New clsFlatPolygon
                    Dim myCutOffs As New clsFlatPolygon
                    myGoodPoly.AddCoord(CrossX, CrossY)
                    WalkRound(my2DPoly, myGoodPoly, A, BEnd, VLimit)
                    myCutOffs.AddCoord(CrossX, CrossY)
                    WalkRound(my2DPoly, myCutOffs, BEnd + 1, BStart, VLimit)
                    Dim Scrap1 As Long = myGoodPoly.NumVerts - 3
                    Dim Scrap2 As Long = myCutOffs.NumVerts - 3
                    Dim GoodArea As Single = -10, CutArea As Single = -10
                    CornerPrep(myGoodPoly)
                    If myGoodPoly.NumVerts >= 3 Then GoodArea = Area2DPoly(myGoodPoly)
                    CornerPrep(myCutOffs)
                    If myCutOffs.NumVerts >= 3 Then CutArea = Area2DPoly(myCutOffs)
                    If GoodArea = -10 AndAlso CutArea = -10 Then ErrorAndExit("Failed to interpret room geometry.")
                    Dim CutsAndHacks As New clsBigTwistCuts
                    my2DPoly = New clsFlatPolygon
                    If GoodArea > CutArea Then
                        CutsAndHacks.Add(BEnd + 1, Scrap2, Hypot(CrossX - BPoint1(0), CrossY - BPoint1(1)))
                        my2DPoly.CopyPoly(myGoodPoly)
                    Else
                        CutsAndHacks.Add(A, Scrap1, Hypot(CrossX - APreStart(0), CrossY - APreStart(1)))
                        my2DPoly.CopyPoly(myCutOffs)
                    End If
                    Return CutsAndHacks
                End If
            Next
        Next
        Return Nothing
    End Function

    ' Appends the vertices from index First forward to Last, wrapping from VLimit to 0.
    Private Sub WalkRound(source As clsFlatPolygon, target As clsFlatPolygon, First As Long, Last As Long, VLimit As Long)
        Dim i As Long = First
        For n As Long = 0 To VLimit
            If i > VLimit Then i = 0
            target.AddCoord(source(i), source.Y(i))
            If i = Last Then Exit For
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' With vertex 0 shifted to the origin, every triple from vertex 1 on must have a determinant
    ''' within 0.00001 of zero. Three or fewer vertices always pass.
    ''' </summary>
    Function AllPointsCoPlanar(ByVal myVH As clsSGVertexHolder) As Boolean
        Dim myMidVH As New clsSGVertexHolder
        myMidVH.CopyVH(myVH, myVH.Coord(0, 0), myVH.Coord(0, 1), myVH.Coord(0, 2))
        For v As Long = 1 To myVH.NumVerts - 3
            If Math.Abs(Determ3(myMidVH, v)) > 0.00001 Then Return False
        Next
        Return True
    End Function

End Module
