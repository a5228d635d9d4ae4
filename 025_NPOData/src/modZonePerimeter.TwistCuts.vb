Partial Module modZonePerimeter

    ''' <summary>
    ''' Finds the first crossing between edge A-1→A and a later, non-adjacent edge BEnd→BEnd+1,
    ''' splits the outline there into two loops that both start at the crossing, tidies each with
    ''' CornerPrep and keeps the larger in my2DPoly. One crossing per call; Nothing when none.
    ''' </summary>
    Private Function CutOffBigTwists(ByRef my2DPoly As clsFlatPolygon, VLimit As Long) As clsBigTwistCuts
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
                    ' counts taken before CornerPrep trims the loops
                    Dim Scrap1 As Long = myGoodPoly.NumVerts - 3
                    Dim Scrap2 As Long = myCutOffs.NumVerts - 3
                    Dim GoodArea As Single = -10, CutArea As Single = -10
                    CornerPrep(myGoodPoly)
                    If myGoodPoly.NumVerts >= 3 Then GoodArea = Area2DPoly(myGoodPoly) Else DBGMSG("Forfeit")
                    CornerPrep(myCutOffs)
                    If myCutOffs.NumVerts >= 3 Then CutArea = Area2DPoly(myCutOffs) Else DBGMSG("Forfeit")
                    Dim CutsAndHacks As New clsBigTwistCuts
                    my2DPoly = New clsFlatPolygon
                    If GoodArea > CutArea Then
                        CutsAndHacks(0) = BEnd + 1
                        CutsAndHacks.SevIndex(0) = Scrap2
                        CutsAndHacks.RepDist(0) = Hypot(CrossX - BPoint1(0), CrossY - BPoint1(1))
                        my2DPoly.CopyPoly(myGoodPoly)
                    Else
                        CutsAndHacks(0) = A
                        CutsAndHacks.SevIndex(0) = Scrap1
                        CutsAndHacks.RepDist(0) = Hypot(CrossX - APreStart(0), CrossY - APreStart(1))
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

End Module
