''' <summary>
''' A flat (2D) polygon: X and Y are parallel arrays sharing one upper limit, -1 when empty.
''' Writing either past the limit grows both.
''' </summary>
Public Class clsFlatPolygon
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

    Public Function AllowCoLocation() As Boolean
        Return False
    End Function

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
        For i As Long = Index To myUpperLimit - 1
            myX(i) = myX(i + 1)
            myY(i) = myY(i + 1)
        Next
        myUpperLimit -= 1
        If myUpperLimit < 0 Then
            myX = Nothing
            myY = Nothing
        Else
            ReDim Preserve myX(myUpperLimit)
            ReDim Preserve myY(myUpperLimit)
        End If
    End Sub

    Public Function GetPoint(Index As Long) As Single()
        Return {myX(Index), myY(Index)}
    End Function

    Public Function Separation(Ind1 As Long, Ind2 As Long) As Single
        Return Hypot(myX(Ind1) - myX(Ind2), myY(Ind1) - myY(Ind2))
    End Function

    ''' <summary>
    ''' Removes vertices that add no shape, walking the closed outline in triples with wrap-around:
    ''' a zero-length edge (per axis, within tolerance), a straight run or a doubling back. Returns
    ''' True if anything was removed.
    ''' </summary>
    Public Function PurgeRedundant(tolerance As Single) As Boolean
        Dim NV As Long = NumVerts()
        Dim I As Long = 0
        Dim DidPurge As Boolean = False
        Do While I < NV
            If NV < 2 Then Exit Do
            Dim I2 As Long = I
            Dim I3 As Long = I + 1
            If I3 >= NV Then I3 -= NV
            Dim I4 As Long = I + 2
            If I4 >= NV Then I4 -= NV
            Dim D1 As Single = myX(I3) - myX(I2)
            Dim D2 As Single = myY(I3) - myY(I2)
            Dim Hold As Single = Math.Max(Math.Abs(D1), Math.Abs(D2))
            Dim Drop As Long = -1
            If Hold <= tolerance Then
                Drop = I3
            Else
                D1 /= Hold : D2 /= Hold
                Dim D3 As Single = myX(I4) - myX(I3)
                Dim D4 As Single = myY(I4) - myY(I3)
                Hold = Math.Max(Math.Abs(D3), Math.Abs(D4))
                If Hold <= tolerance Then
                    Drop = I4
                Else
                    D3 /= Hold : D4 /= Hold
                    If (IsWithin(tolerance, D1, D3) AndAlso IsWithin(tolerance, D2, D4)) OrElse
                       (IsWithin(tolerance, D1, -D3) AndAlso IsWithin(tolerance, D2, -D4)) Then Drop = I3
                End If
            End If
            If Drop >= 0 Then
                DropCoord(Drop)
                DidPurge = True
                NV -= 1
                If I > 0 Then I -= 1
                If I > 0 Then I -= 1
            Else
                I += 1
            End If
        Loop
        Return DidPurge
    End Function

    ''' <summary>
    ''' True if the segment Point1-Point2 crosses an edge of this outline; edges that start or end
    ''' at SkipIndex are left out.
    ''' </summary>
    Public Function TestLineCross(Point1() As Single, Point2() As Single, SkipIndex As Long) As Boolean
        Return CountLineCross(Point1, Point2, SkipIndex, SkipIndex) > 0
    End Function

    ''' <summary>
    ''' Counts the edges of this outline that the segment Point1-Point2 crosses, leaving out edges
    ''' that touch vertex Skip1 or Skip2.
    ''' </summary>
    Public Function CountLineCross(Point1() As Single, Point2() As Single, Skip1 As Long, Skip2 As Long) As Long
        Dim NC As Long = NumVerts() - 1
        Dim Count As Long = 0
        For I As Long = 0 To NC
            Dim I2 As Long = I + 1
            If I2 > NC Then I2 = 0
            If I <> Skip1 AndAlso I2 <> Skip1 AndAlso I <> Skip2 AndAlso I2 <> Skip2 Then
                If LinesCross(Point1, Point2, GetPoint(I), GetPoint(I2)) Then Count += 1
            End If
        Next
        Return Count
    End Function

    ''' <summary>
    ''' Moves each later vertex onto an earlier one when the two are closer than power apart
    ''' (neighbours excepted).
    ''' </summary>
    Public Sub Magnetise(power As Single)
        Dim NC As Long = NumVerts() - 1
        For I1 As Long = 0 To NC
            For I2 As Long = I1 + 2 To NC
                If Separation(I1, I2) < power Then
                    myX(I2) = myX(I1)
                    myY(I2) = myY(I1)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Snaps any coordinate within power of zero to exactly zero.
    ''' </summary>
    Public Sub Iron(power As Single)
        For I As Long = 0 To NumVerts() - 1
            If IsWithin(power, myX(I), 0) Then myX(I) = 0
            If IsWithin(power, myY(I), 0) Then myY(I) = 0
        Next
    End Sub

    ''' <summary>
    ''' Appends to whatever this polygon already holds.
    ''' </summary>
    Public Sub CopyPoly(otherPol As clsFlatPolygon)
        For I As Long = 0 To otherPol.NumVerts - 1
            AddCoord(otherPol.X(I), otherPol.Y(I))
        Next
    End Sub

End Class

''' <summary>
''' Repairs cut out of a flat outline by CutOffBigTwists: for each entry, the vertex moved
''' (RepIndex), how far along its edge (RepDist), and how many vertices after it went (SevIndex + 1).
''' KitSize is the last index, -1 when empty.
''' </summary>
Public Class clsBigTwistCuts
    Private myRepIndex As New List(Of Long)
    Private myRepDist As New List(Of Single)
    Private mySevIndex As New List(Of Long)

    Default Public ReadOnly Property RepIndex(Index As Long) As Long
        Get
            Return myRepIndex(CInt(Index))
        End Get
    End Property
    Public ReadOnly Property RepDist(Index As Long) As Single
        Get
            Return myRepDist(CInt(Index))
        End Get
    End Property
    Public ReadOnly Property SevIndex(Index As Long) As Long
        Get
            Return mySevIndex(CInt(Index))
        End Get
    End Property
    Public Sub Add(repIndexValue As Long, sevIndexValue As Long, repDistValue As Single)
        myRepIndex.Add(repIndexValue)
        mySevIndex.Add(sevIndexValue)
        myRepDist.Add(repDistValue)
    End Sub
    Public Function KitSize() As Long
        Return myRepIndex.Count - 1
    End Function
End Class
