' Provides helpers that turn room surfaces with holes and windows into single vertex outlines.
' FlatPolygon stores a 2D outline as parallel X and Y lists and offers vertex cleanup,
' edge-crossing tests and snapping. RoomSurfaceGuide keeps parallel arrays indexed by each
' surface's unique index. Its CompleteGuide classifies surfaces in successive passes and calls
' ExcavateHole for holes that no child surface fills. ExcavateHole splices each such hole into its
' host outline through a bridge, then calls RetractHole to adjust the bridge points until the
' bridge edge crosses no other edge.
Imports System.Runtime.InteropServices

Module modExtraClasses

#Region "Classes Used by Other Classes"

    'In general this module is for those classes whose functionality depends
    'on the use of other classes, but which are entirely member-supported.
    'These classes are those which are exclusively used by one other class,
    'and which could as easily be used inside that other class.

    Public Class SimpleTwistCuts
        ''' <summary>
        ''' RepIndex and RepDist are parallel lists, and nothing here keeps them the same length, so
        ''' callers must add to both together.
        ''' </summary>
        Private myRepIndex As New List(Of Long)
        Private myRepDist As New List(Of Single)

        Public ReadOnly Property RepIndex As List(Of Long)
            Get
                Return myRepIndex
            End Get
        End Property
        Public ReadOnly Property RepDist As List(Of Single)
            Get
                Return myRepDist
            End Get
        End Property

        ''' <summary>
        ''' Returns the last valid index rather than the count, so an empty kit gives -1 and a loop
        ''' 0 To KitSize() runs zero times.
        ''' </summary>
        Public Function KitSize() As Long
            Return RepIndex.Count - 1
        End Function

    End Class

    Public Class BigTwistCuts
        Private myRepIndex As New List(Of Long)
        Private myRepDist As New List(Of Single) 'Theis VH's distance from target
        ''' <summary>
        ''' SevIndex is a third list beside RepIndex, but KitSize looks only at RepIndex.
        ''' </summary>
        Private mySevIndex As New List(Of Long)

        Public ReadOnly Property RepIndex As List(Of Long)
            Get
                Return myRepIndex
            End Get
        End Property
        Public ReadOnly Property SevIndex As List(Of Long)
            Get
                Return mySevIndex
            End Get
        End Property
        Public ReadOnly Property RepDist As List(Of Single)
            Get
                Return myRepDist
            End Get
        End Property

        ''' <summary>
        ''' Last valid index of RepIndex, for example 3 when four entries are held, or -1 when
        ''' empty.
        ''' </summary>
        Public Function KitSize() As Long
            Return myRepIndex.Count - 1
        End Function

    End Class
    Public Class FlatPolygon
        Private myX As New List(Of Single)
        Private myY As New List(Of Single)

        ''' <summary>
        ''' X and Y return the live lists, so edits through them change the polygon directly;
        ''' AddCoord and DropCoord are the members that keep both lists in step.
        ''' </summary>
        Public ReadOnly Property X As List(Of Single)
            Get
                Return myX
            End Get
        End Property
        Public ReadOnly Property Y As List(Of Single)
            Get
                Return myY
            End Get
        End Property

        Public Function AllowCoLocation() As Boolean
            Return False
        End Function
        Public Function NumVerts() As Long
            Return myX.Count
        End Function
        Public Sub AddCoord(newX As Single, newY As Single)
            myX.Add(newX)
            myY.Add(newY)
        End Sub
        Public Sub DropCoord(Index As Long)
            myX.RemoveAt(Index)
            myY.RemoveAt(Index)
        End Sub
        ''' <summary>
        ''' Wraps one step past either end: Index = NumVerts gives vertex 0 and -1 gives the last
        ''' vertex, so callers can ask for the neighbours of the ends without bounds checks. Indices
        ''' further out are not wrapped.
        ''' </summary>
        Public Function GetPoint(Index As Long) As Single()
            If Index >= myX.Count Then Index = 0
            If Index < 0 Then Index = myX.Count - 1
            Return {myX(Index), myY(Index)}
        End Function
        ''' <summary>
        ''' Walks each run of three consecutive vertices I, I+1, I+2 (wrapping at the end) and drops
        ''' one vertex when an edge is shorter than tolerance or when both edges point the same way
        ''' or exactly back on each other. Example (0,0),(5,0),(10,0): both edges normalise to
        ''' (1,0), so (5,0) is dropped.
        ''' </summary>
        Public Function PurgeRedundant(tolerance As Single) As Boolean
            'Purges redundant vertex in the 2D polygon
            Dim NV As Long = NumVerts()
            Dim I As Long = 0
            Dim Index2 As Long
            Dim Index3 As Long
            Dim Index4 As Long
            Dim Del1 As Single
            Dim Del2 As Single
            Dim Del3 As Single
            Dim Del4 As Single
            Dim Hold As Single

            Dim DidPurge As Boolean = False
            Do While I < NV
                ' NV is kept current as vertices are dropped, and with fewer than two vertices
                ' there is no edge left to test.
                If NV < 2 Then Exit Do

                Index2 = I
                Index3 = I + 1
                If Index3 >= NV Then Index3 = Index3 - NV
                Index4 = I + 2
                If Index4 >= NV Then Index4 = Index4 - NV

                Del1 = myX(Index3) - myX(Index2)
                Del2 = myY(Index3) - myY(Index2)
                ' Edge length here is the larger of |dx| and |dy|. Dividing by it scales each edge
                ' so its larger component is ±1, which lets directions be compared regardless of
                ' edge length.
                Hold = Math.Max(Math.Abs(Del1), Math.Abs(Del2))
                If Hold <= tolerance Then
                    DropCoord(Index3)
                    DidPurge = True
                    NV -= 1
                    If I > 0 Then I -= 1
                    If I > 0 Then I -= 1
                Else
                    Del1 /= Hold
                    Del2 /= Hold

                    Del3 = myX(Index4) - myX(Index3)
                    Del4 = myY(Index4) - myY(Index3)
                    Hold = Math.Max(Math.Abs(Del3), Math.Abs(Del4))
                    If Hold <= tolerance Then
                        DropCoord(Index4)
                        DidPurge = True
                        NV -= 1
                        If I > 0 Then I -= 1
                        If I > 0 Then I -= 1
                    Else
                        Del3 /= Hold
                        Del4 /= Hold

                        ' Same direction: the middle vertex lies on a straight run and adds no
                        ' shape.
                        If IsWithin(tolerance, Del1, Del3) AndAlso IsWithin(tolerance, Del2, Del4) Then
                            DropCoord(Index3)
                            DidPurge = True
                            NV -= 1
                            If I > 0 Then I -= 1
                            If I > 0 Then I -= 1
                        ElseIf IsWithin(tolerance, Del1, -Del3) AndAlso IsWithin(tolerance, Del2, -Del4) Then
                            DropCoord(Index3)
                            DidPurge = True
                            NV -= 1
                            If I > 0 Then I -= 1
                            If I > 0 Then I -= 1
                        Else
                            I += 1
                        End If
                    End If
                End If
            Loop
            ' True when any vertex was removed, so callers can tell whether the outline changed.
            Return DidPurge

        End Function
        Public Function TestLineCross(Point1() As Single, Point2() As Single, SkipIndex As Long) As Boolean
            'Tests if a new line would cross any other VEXs
            Dim NC As Long = NumVerts() - 1
            Dim I2 As Long
            Dim OINTPoint3(1) As Single
            Dim OINTPoint4(1) As Single

            For I As Long = 0 To NC
                I2 = I + 1
                If (I2 > NC) Then I2 = 0

                ' An edge is skipped if either end is SkipIndex, which leaves out the two edges
                ' meeting at that vertex; an index outside the polygon tests every edge.
                If (I <> SkipIndex) AndAlso (I2 <> SkipIndex) Then
                    OINTPoint3(0) = myX(I)
                    OINTPoint3(1) = myY(I)

                    OINTPoint4(0) = myX(I2)
                    OINTPoint4(1) = myY(I2)

                    If LinesCross(Point1, Point2, OINTPoint3, OINTPoint4, 0, 0) Then Return True
                End If
            Next

            Return False

        End Function
        ''' <summary>
        ''' Like TestLineCross, but it leaves out edges touching either of two vertices and counts
        ''' crossings instead of stopping. RetractHole passes both ends of a bridge edge, so that
        ''' edge and its neighbours are not counted against themselves.
        ''' </summary>
        Public Function CountLineCross(Point1() As Single, Point2() As Single, Skip1 As Long, Skip2 As Long) As Long
            'Tests if a new line would cross another VEX
            Dim NC As Long = NumVerts() - 1
            Dim I2 As Long
            Dim OINTPoint3(1) As Single
            Dim OINTPoint4(1) As Single
            Dim Count As Long = 0

            For I As Long = 0 To NC
                I2 = I + 1
                If (I2 > NC) Then I2 = 0

                If (I <> Skip1) AndAlso (I2 <> Skip1) AndAlso (I <> Skip2) AndAlso (I2 <> Skip2) Then
                    OINTPoint3(0) = myX(I)
                    OINTPoint3(1) = myY(I)

                    OINTPoint4(0) = myX(I2)
                    OINTPoint4(1) = myY(I2)

                    If LinesCross(Point1, Point2, OINTPoint3, OINTPoint4, 0, 0) Then
                        Count += 1L
                    End If
                End If
            Next

            Return Count
        End Function
        ''' <summary>
        ''' Snaps any vertex closer than power to an earlier vertex onto that vertex, creating
        ''' co-located points. Adjacent vertices are never compared. The inner loop starts at I1+2,
        ''' and for vertex 0 it stops at NC-1 because the last vertex is its neighbour across the
        ''' wrap. With five vertices, pairs tested are (0,2),(0,3),(1,3),(1,4),(2,4).
        ''' </summary>
        Public Sub Magnetise(power As Single)
            Dim NC As Long = NumVerts() - 1

            For I1 As Long = 0 To NC
                For I2 As Long = I1 + 2 To If(I1 = 0, NC - 1, NC)
                    ' The earlier index wins, and later comparisons see the snapped coordinates.
                    If Separation(I1, I2) < power Then
                        myX(I2) = myX(I1)
                        myY(I2) = myY(I1)
                    End If
                Next
            Next

        End Sub
        ''' <summary>
        ''' Zeroes each coordinate lying within power of zero, treating X and Y separately; with
        ''' power 0.001, x = 0.0004 becomes 0 while y = 0.002 stays.
        ''' </summary>
        Public Sub Iron(power As Single)
            Dim NV As Long = NumVerts() - 1
            For I As Long = 0 To NV
                If IsWithin(power, myX(I), 0) Then myX(I) = 0
                If IsWithin(power, myY(I), 0) Then myY(I) = 0
            Next
        End Sub
        ''' <summary>
        ''' Straight-line distance between two vertices, taken with Hypot of their X and Y
        ''' differences.
        ''' </summary>
        Public Function Separation(Ind1 As Long, Ind2 As Long) As Single
            Dim DelX As Single, DelY As Single
            DelX = myX(Ind1) - myX(Ind2)
            DelY = myY(Ind1) - myY(Ind2)
            Return Hypot(DelX, DelY)
        End Function
        ''' <summary>
        ''' Appends to this polygon without clearing it first, so copying into a non-empty polygon
        ''' joins the two outlines.
        ''' </summary>
        Public Sub CopyPoly(othPol As FlatPolygon)
            For I As Long = 0 To othPol.NumVerts - 1
                AddCoord(othPol.X(I), othPol.Y(I))
            Next
        End Sub
        ''' <summary>
        ''' Reverses the vertex order, and so the winding, e.g. (a,b,c) becomes (c,b,a). A snapshot
        ''' is taken first because this polygon's own lists are emptied before being refilled.
        ''' </summary>
        Public Sub Reverse()
            Dim othPolX As New FlatPolygon
            othPolX.CopyPoly(Me)
            Do While NumVerts() > 0
                DropCoord(0)
            Loop
            For I As Long = othPolX.NumVerts - 1 To 0 Step -1
                AddCoord(othPolX.X(I), othPolX.Y(I))
            Next
        End Sub

    End Class

    Public Class RoomSurfaceGuide
        Private myCode() As Char
        Private mySurf() As TBD.RoomSurface
        Private myVH() As clsIDFVertexHolder
        Private myParent() As Long 'The Unique Index is the index of the associated surface
        Private myHoles() As Long
        ''' <summary>
        ''' Parent(I) defaults to 0, so it only means something when HasParent(I) is True, which is
        ''' why CompleteGuide tests HasParent first.
        ''' </summary>
        Private myHasParent() As Boolean
        Private myAssocFen() As Long
        Private myAltitude() As Single
        Private myGreaterArea() As Single
        ''' <summary>
        ''' The two Unresolved arrays are working counters for CompleteGuide. They are filled for S
        ''' surfaces in its fourth pass and reduced as child windows claim holes, and both must
        ''' reach zero by the end.
        ''' </summary>
        Private myHolesUnresolved() As Long
        Private myAssocFenUnresolved() As Long
        Private myIDFSurface() As clsIDFSurface

        ''' <summary>
        ''' Default property, so guide(I) reads or writes the code letter of surface I.
        ''' </summary>
        Default Public Property Code(Index As Long) As Char
            Get
                Return myCode(Index)
            End Get
            Set(value As Char)
                myCode(Index) = value
            End Set
        End Property
        ''' <summary>
        ''' Write-only from outside. ExcavateHole and SurfToIndex read the stored surfaces
        ''' internally.
        ''' </summary>
        Public WriteOnly Property Surf(Index As Long) As TBD.RoomSurface 'The index is the unique index of the RoomSurfaceGuide for which this is all for.
            Set(value As TBD.RoomSurface)
                mySurf(Index) = value
            End Set
        End Property
        Public Property VH(Index As Long) As clsIDFVertexHolder 'Index is unique index
            Get
                Return myVH(Index)
            End Get
            Set(value As clsIDFVertexHolder)
                myVH(Index) = value
            End Set
        End Property
        Public Property Altitude(Index As Long) As Single 'Index is the surface unique index
            Get
                Return myAltitude(Index)
            End Get
            Set(value As Single)
                myAltitude(Index) = value
            End Set
        End Property
        Public Property GreaterArea(Index As Long) As Single 'Index is the surface unique index
            Get
                Return myGreaterArea(Index)
            End Get
            Set(value As Single)
                myGreaterArea(Index) = value
            End Set
        End Property
        Public Property Parent(Index As Long) As Long
            Get
                Return myParent(Index)
            End Get
            Set(value As Long)
                myParent(Index) = value
            End Set
        End Property
        Public Property AssocFen(Index As Long) As Long
            Get
                Return myAssocFen(Index)
            End Get
            Set(value As Long)
                myAssocFen(Index) = value
            End Set
        End Property
        ''' <summary>
        ''' The getter returns the highest valid index, not the count, so loops run 0 To Size(). The
        ''' setter re-creates every array with value+1 elements and discards all earlier contents
        ''' because ReDim has no Preserve. Size must therefore be set once, before any indexed
        ''' property is filled; Size = 4 allows indices 0 to 4.
        ''' </summary>
        Public Property Size() As Long
            Get
                Return UBound(myCode)
            End Get
            Set(value As Long)
                ReDim myCode(CInt(value))
                ReDim myParent(CInt(value))
                ReDim mySurf(CInt(value))
                ReDim myVH(CInt(value))
                ReDim myHoles(CInt(value))
                ReDim myHasParent(CInt(value))
                ReDim myAssocFen(CInt(value))
                ReDim myAltitude(CInt(value))
                ReDim myGreaterArea(CInt(value))
                ReDim myHolesUnresolved(CInt(value))
                ReDim myAssocFenUnresolved(CInt(value))
                ReDim myIDFSurface(CInt(value))
            End Set
        End Property
        Public Property IDFSurface(Index As Long) As clsIDFSurface
            'A link to the surface (with windows)
            Get
                Return myIDFSurface(Index)
            End Get
            Set(value As clsIDFSurface)
                myIDFSurface(Index) = value
            End Set
        End Property
        Public Property Holes(Index As Long) As Long
            Get
                Return myHoles(Index)
            End Get
            Set(value As Long)
                myHoles(Index) = value
            End Set
        End Property
        Public Property HasParent(Index As Long) As Boolean
            Get
                Return myHasParent(Index)
            End Get
            Set(value As Boolean)
                myHasParent(Index) = value
            End Set
        End Property

        ''' <summary>
        ''' Classifies surfaces in order and resolves holes. Codes S arrive already set, and this
        ''' method only assigns D, F, W and P. Pass one marks children that duplicate their parent
        ''' as D. Pass two marks remaining children F if they have holes and W otherwise. Pass three
        ''' moves a W onto a neighbouring F at the same altitude as P. Pass four cleans outlines and
        ''' cuts in unfilled holes. Pass five checks that hole counts on S surfaces balance. Pass
        ''' six fills in missing F areas. Any imbalance ends the export through ErrorAndExit.
        ''' </summary>
        Public Sub CompleteGuide(PM As clsProjectManager)
            Dim I As Long
            Dim DummyVH As clsIDFVertexHolder
            'The first loop will deal with all probably windows
            For I = 0 To Size()
                ' Only a child lying at its parent's altitude, within 0.0001, can be a duplicate
                ' of it.
                If HasParent(I) AndAlso (IsWithin(0.0001, myAltitude(I), myAltitude(Parent(I)))) Then
                    'The surface has a parent, so it's possibly trivial...
                    If GreaterArea(Parent(I)) = 0 Then
                        ' Works on a copy so purging and split handling do not alter the stored
                        ' outline; only the area is taken from it.
                        DummyVH = New clsIDFVertexHolder
                        DummyVH.CopyVH(myVH(Parent(I)))
                        DummyVH.PurgeRedundant()
                        If Not DummyVH.AllowCoLocation Then DummyVH.HandleSplits(PM, 0.01)
                        ' Fewer than three vertices after cleanup leaves no area, so 0 is kept.
                        ' Because 0 also marks an area not yet computed, such a surface is
                        ' measured again each time it is met.
                        If DummyVH.NumVerts < 3 Then
                            GreaterArea(Parent(I)) = 0 'A fully co-located parent gets a 0 point because it's a window
                        Else
                            'otherwise the fallback area is the area
                            GreaterArea(Parent(I)) = AnglesAndArea(PM, DummyVH, True)(2)
                            ' The code treats -9999 from AnglesAndArea as a non-planar surface.
                            If GreaterArea(Parent(I)) = -9999 Then
                                DBGMSG(PM, "Caught non planar surface early")
                                'This piece of code is to catch non-planar surfaces
                                'before doing anything because the vh machine doesn't
                                'catch this issue
                                Do While myVH(Parent(I)).NumVerts > 2
                                    myVH(Parent(I)).DropVertex(0, False)
                                Loop
                                GreaterArea(Parent(I)) = 0
                            End If
                        End If
                    End If
                    If GreaterArea(I) = 0 Then
                        DummyVH = New clsIDFVertexHolder
                        DummyVH.CopyVH(myVH(I))
                        DummyVH.PurgeRedundant()
                        If Not DummyVH.AllowCoLocation Then DummyVH.HandleSplits(PM, 0.01)
                        If DummyVH.NumVerts < 3 Then
                            GreaterArea(I) = 0 'A fully co-located parent gets a 0 point because it's a window
                        Else
                            'otherwise the fallback area is the area
                            GreaterArea(I) = AnglesAndArea(PM, DummyVH, True)(2)
                            If GreaterArea(I) = -9999 Then
                                DBGMSG(PM, "Caught non planar surface early")
                                'This piece of code is to catch non-planar surfaces
                                'before doing anything because the vh machine doesn't
                                'catch this issue
                                Do While myVH(I).NumVerts > 2
                                    myVH(I).DropVertex(0, False)
                                Loop
                                GreaterArea(I) = 0
                            End If
                        End If
                    End If
                    ' Equal areas at the same altitude mean the child covers its whole parent, so
                    ' the child is marked as a duplicate and no longer counts as one of the
                    ' parent's fenestrations.
                    If IsWithin(0.001, GreaterArea(Parent(I)), GreaterArea(I)) Then
                        Code(I) = "D"
                        AssocFen(Parent(I)) -= 1 'The parent is said to be associated with one less fenestration
                    End If
                End If
            Next
            'The second loop now checks for special "broken" windows
            For I = 0 To Size()
                If HasParent(I) Then
                    If Not Code(I) = "D" Then
                        ' A child with its own hole is an F, which can in turn act as a parent for
                        ' a W.
                        If Holes(I) > 0 Then 'I only want to compare relatives, not surfaces with myHoles=0
                            Code(I) = "F" 'Fenestration
                            If Holes(I) > 1 Then
                                'Two or more holes makes no sense
                                'An exit would be inevitible in such a case
                                'so after the VH has been adjusted we could do an exit here
                                'just to be safe.
                                ErrorAndExit(PM, FmtStr("STR_FailedWindowReexport"), "5001")
                            End If
                        Else
                            Code(I) = "W" 'Window
                        End If
                    End If
                End If
            Next
            'The third loop now makes extra passes for certain windows
            For I = 0 To Size()
                ' A W lying next in index to an F at the same altitude is moved onto that F. The
                ' previous index is checked first, then the next one. The previous F is passed
                ' over when the surface two places back already has it as its parent.
                If Code(I) = "W" Then
                    If Code(I - 1) = "F" AndAlso
                       (Not Parent(I - 2) = I - 1) AndAlso
                       IsWithin(0.001, Altitude(I), Altitude(I - 1)) Then
                        'The window is also to follow a fenestration that shares an altitude
                        AssocFen(Parent(I)) -= 1 'The parent is said to be associated with one less fenestration
                        Parent(I) = I - 1
                        Code(I) = "P" 'Pre
                    ElseIf Not I = Size() AndAlso Code(I + 1) = "F" AndAlso IsWithin(0.001, Altitude(I), Altitude(I + 1)) Then
                        'The window is also to precede a fenestration that shares an altitude
                        AssocFen(Parent(I)) -= 1 'The parent is said to be associated with one less fenestration
                        Parent(I) = I + 1
                        Code(I) = "P" 'Pre
                    End If
                End If
            Next
            'The fourth loop prepares the surface (M and S) by purging them
            For I = 0 To Size()
                Select Case Code(I)
                    Case "D"
                    Case "S"
                        myAssocFenUnresolved(I) = AssocFen(I)
                        myHolesUnresolved(I) = Holes(I)
                        ' Extra holes beyond the expected fenestrations are openings no child
                        ' surface fills, and they must be cut into the outline. With no
                        ' fenestrations at all, every hole is cut.
                        If myHolesUnresolved(I) > myAssocFenUnresolved(I) Then
                            If myAssocFenUnresolved(I) = 0 Then
                                For A As Long = 0 To myHolesUnresolved(I) - 1
                                    ExcavateHole(PM, I, A)
                                Next
                            Else
                                ' Example: Holes 3 and AssocFen 2 give SolveHoles 1, so exactly
                                ' one hole must fail to match any child outline.
                                Dim SolveHoles As Long = myHolesUnresolved(I) - myAssocFenUnresolved(I)
                                Dim CheckH As clsIDFVertexHolder
                                Dim HoleCheck As Boolean
                                For A As Long = 0 To myHolesUnresolved(I) - 1
                                    HoleCheck = False
                                    'We check all fenestrations, not just windows
                                    CheckH = New clsIDFVertexHolder
                                    CheckH.CopyTBDPoly(mySurf(I).GetPerimeter.GetHole(A))
                                    'Next we check our base window list to see if the hole is in the list
                                    For B As Long = 0 To Size()
                                        ' Each hole is compared, within 0.001, with the outline of
                                        ' every surface not coded S or D; a match means a window
                                        ' fills that hole.
                                        If B <> I AndAlso
                                        Not Code(B) = "S" AndAlso
                                        Not Code(B) = "D" AndAlso
                                        CheckH.MatchesVH(myVH(B), 0.001) Then
                                            HoleCheck = True
                                            Exit For
                                        End If
                                    Next
                                    'If the hole is missing from the list, we excavate it
                                    If Not HoleCheck Then
                                        DBGMSG(PM, "Excavating a hole...")
                                        ExcavateHole(PM, I, A)
                                        SolveHoles -= 1
                                    End If
                                Next
                                ' Cutting more or fewer holes than the surplus means the matching
                                ' went wrong, so the export stops.
                                If Not SolveHoles = 0 Then ErrorAndExit(PM, FmtStr("STR_FailedWindowReexport"), "5001")
                            End If
                            ' After cutting, the holes still open are exactly those that
                            ' fenestrations are expected to fill.
                            myHolesUnresolved(I) = myAssocFenUnresolved(I)
                        End If
                        ' Cleanup runs after excavation so the spliced host outline is purged and
                        ' split-handled too.
                        myVH(I).PurgeRedundant()
                        If Not myVH(I).AllowCoLocation Then myVH(I).HandleSplits(PM, 0.01)
                    Case "F"
                        'Fenestrations still eat their parent holes
                        myAssocFenUnresolved(Parent(I)) -= 1
                        myHolesUnresolved(Parent(I)) -= 1
                        myVH(I).PurgeRedundant()
                        If Not myVH(I).AllowCoLocation Then myVH(I).HandleSplits(PM, 0.01)
                    Case "P"
                        ' A P only needs cleanup, because pass three already reduced its old
                        ' parent's count.
                        myVH(I).PurgeRedundant()
                        If Not myVH(I).AllowCoLocation Then myVH(I).HandleSplits(PM, 0.01)
                    Case "W"
                        'Windows eat their parent holes
                        myAssocFenUnresolved(Parent(I)) -= 1
                        myHolesUnresolved(Parent(I)) -= 1
                        myVH(I).PurgeRedundant()
                        If Not myVH(I).AllowCoLocation Then myVH(I).HandleSplits(PM, 0.01)
                End Select
            Next
            'One more to ensure that any Ms and Ss resolved holes
            For I = 0 To Size()
                If Code(I) = "S" Then
                    ' Every expected fenestration and every hole of a host must now be accounted
                    ' for.
                    If Not myAssocFenUnresolved(I) = 0 Then _
                       ErrorAndExit(PM, FmtStr("STR_FailedWindowReexport"), "5001")
                    If Not myHolesUnresolved(I) = 0 Then _
                       ErrorAndExit(PM, FmtStr("STR_FailedWindowReexport"), "5001")
                End If
            Next
            'THe final loop calculates fenestration areas
            For I = 0 To Size()
                ' Only F areas still at 0 are computed here, from the stored outline rather than a
                ' cleaned copy.
                If (Code(I) = "F") AndAlso (GreaterArea(I) = 0) Then GreaterArea(I) = AnglesAndArea(PM, VH(I), False)(2)
            Next

        End Sub

        ''' <summary>
        ''' Cuts hole HoleIndex of surface SurfIndex into that surface's outline as a keyhole. It
        ''' projects host and hole to 2D with angle Dim2 and picks the closest host-hole vertex pair
        ''' whose joining segment crosses neither outline. The hole ring is then spliced in at that
        ''' host vertex, followed by RetractHole. If that fails, the hole is spliced in the opposite
        ''' direction from a saved copy; a second failure ends with code 5002.
        ''' </summary>
        Public Sub ExcavateHole(PM As clsProjectManager, SurfIndex As Long, HoleIndex As Long)
            Dim HolePoly As TBD.Polygon = mySurf(SurfIndex).GetPerimeter.GetHole(HoleIndex)
            ' VH is the guide's stored holder itself, so every insertion changes the surface's
            ' outline directly; SaveVH keeps the outline as it was before the splice.
            Dim VH As clsIDFVertexHolder = myVH(SurfIndex)

            Dim test As Single

            Dim MinDist As Single = 100000000
            Dim BindIndex As Long = -1
            Dim HoleIndex2 As Long = -1
            Dim NewIndex As Long

            Dim NC As Long = VH.NumVerts - 1

            Dim MinXVal As Single
            Dim MinYVal As Single
            Dim MinZval As Single

            Dim SaveVH As clsIDFVertexHolder
            Dim CoordHold As TBD.TasPoint

            Dim HoleNumVerts As Long = 0

            ' Probes hole points until GetPoint returns Nothing, leaving HoleNumVerts as the
            ' highest valid index, e.g. 3 for a four-point hole.
            Do While Not HolePoly.GetPoint(HoleNumVerts + 1) Is Nothing
                HoleNumVerts += 1
            Loop

            Dim FullPoly As FlatPolygon
            ' 0.017453292519943295 is pi/180, converting the first angle from JustAngles from
            ' degrees to radians.
            Dim Dim2 As Single = (JustAngles(VH)(0) * 0.017453292519943295)
            FullPoly = TwoDPolyFromVH(PM, VH, Dim2, False)
            Dim SmallVH As New clsIDFVertexHolder
            ' Host vertex 0 is put ahead of the hole points for the projection and removed from
            ' both SmallVH and SmallPoly afterwards, so SmallPoly index B lines up with hole point
            ' B.
            SmallVH.InsertVertex(0, VH(0, 0), VH(0, 1), VH(0, 2))
            Dim SmallPoly As FlatPolygon
            Dim Point3(1) As Single
            Dim Point4(1) As Single

            For A As Long = 0 To HoleNumVerts
                CoordHold = HolePoly.GetPoint(A)
                SmallVH.InsertVertex(A + 1, CoordHold.x, CoordHold.y, CoordHold.z)
            Next

            SmallPoly = TwoDPolyFromVH(PM, SmallVH, Dim2, False)
            SmallVH.DropVertex(0, False)
            SmallPoly.DropCoord(0)

            ' Nearest-pair search: a pair is taken only if it is closer than the best so far and
            ' its segment crosses no host edge (except those at A) and no hole edge (except those
            ' at B); Continue For moves on to the next hole point.
            For A As Long = 0 To NC
                Point3(0) = FullPoly.X(A)
                Point3(1) = FullPoly.Y(A)
                For B As Long = 0 To HoleNumVerts
                    test = Hypot(FullPoly.X(A) - SmallPoly.X(B), FullPoly.Y(A) - SmallPoly.Y(B))
                    If test < MinDist Then
                        Point4(0) = SmallPoly.X(B)
                        Point4(1) = SmallPoly.Y(B)
                        If FullPoly.TestLineCross(Point3, Point4, A) Then Continue For
                        If SmallPoly.TestLineCross(Point3, Point4, B) Then Continue For
                        MinDist = test
                        BindIndex = A
                        HoleIndex2 = B
                    End If
                Next
            Next

            ' An unchanged MinDist means no pair of vertices could be joined without crossing an
            ' edge.
            If MinDist = 100000000 Then ErrorOhHeckExport(PM, "5002")

            MinXVal = VH(BindIndex, 0)
            MinYVal = VH(BindIndex, 1)
            MinZval = VH(BindIndex, 2)

            SaveVH = New clsIDFVertexHolder
            SaveVH.CopyVH(VH)

            CoordHold = HolePoly.GetPoint(HoleIndex2)
            ' Each insert at BindIndex pushes earlier inserts forward, so the final order reverses
            ' the insert order. For a four-point hole with HoleIndex2 = 2 the outline reads host
            ' copy, P2, P3, P0, P1, P2, original host vertex. That is HoleNumVerts + 3 new points.
            VH.InsertVertex(BindIndex, CoordHold.x, CoordHold.y, CoordHold.z)
            For A As Long = HoleNumVerts To 0 Step -1
                NewIndex = A + HoleIndex2
                ' Wraps around the hole ring; with HoleNumVerts 3 and HoleIndex2 2, A = 3 gives 5,
                ' then 5 - 4 = 1.
                If NewIndex > HoleNumVerts Then NewIndex -= HoleNumVerts + 1
                CoordHold = HolePoly.GetPoint(NewIndex)
                VH.InsertVertex(BindIndex, CoordHold.x, CoordHold.y, CoordHold.z)
            Next
            VH.InsertVertex(BindIndex, MinXVal, MinYVal, MinZval)
            If Not VH.AllowCoLocation Then
                ' Passes BindIndex and HoleNumVerts so RetractHole can find the two bridge edges:
                ' host copy to first P2 at BindIndex and BindIndex+1, and second P2 to original
                ' host at BindIndex+HoleNumVerts+2 and +3.
                If Not RetractHole(PM, VH, BindIndex, HoleNumVerts, Dim2) Then
                    DBGMSG(PM, "Reverse hole")
                    ' Returns to the pre-splice outline via SaveVH and splices again in the
                    ' reverse order. The same example then reads host copy, P2, P1, P0, P3, P2,
                    ' host, with the bridge points at the same positions as before.
                    VH.CopyVH(SaveVH)
                    For A As Long = 0 To HoleNumVerts
                        NewIndex = A + HoleIndex2
                        If NewIndex > HoleNumVerts Then NewIndex -= HoleNumVerts + 1
                        CoordHold = HolePoly.GetPoint(NewIndex)
                        VH.InsertVertex(BindIndex, CoordHold.x, CoordHold.y, CoordHold.z)
                    Next
                    CoordHold = HolePoly.GetPoint(HoleIndex2)
                    VH.InsertVertex(BindIndex, CoordHold.x, CoordHold.y, CoordHold.z)
                    VH.InsertVertex(BindIndex, MinXVal, MinYVal, MinZval)
                    If Not RetractHole(PM, VH, BindIndex, HoleNumVerts, Dim2) Then
                        ErrorOhHeckExport(PM, "5002")
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Finds the index whose stored surface is the very same object (Is compares references,
        ''' not contents), taking the first match. No match ends the export with code 5025.
        ''' </summary>
        Public Function SurfToIndex(PM As clsProjectManager, trySurf As TBD.RoomSurface) As Long
            'Converts a surface to the appropriate index
            For I As Long = 0 To Size()
                If trySurf Is mySurf(I) Then
                    Return I
                End If
            Next
            'If no index was found
            ErrorAndExit(PM, FmtStr("STR_FailedWindowReexport"), "5025")
        End Function

    End Class

    ''' <summary>
    ''' Saves the four bridge points' coordinates, retracts all four with step 0.01, and checks in
    ''' 2D whether the entry bridge edge Index1-Index2 crosses any other edge. On a crossing it
    ''' restores the saved points and tries another subset. The bits of TestCombo pick the subset: 1
    ''' is Index1, 2 is Index2, 4 is Index3 and 8 is Index4. The order runs 3, 5, 7, 10, 11, 12, 13,
    ''' 14, 15. Reaching 16 restores the points without retracting any and returns False.
    ''' </summary>
    Function RetractHole(PM As clsProjectManager,
                        ByRef theVH As clsIDFVertexHolder,
                        MinIndexF As Long, HLimit As Long, OrientVal As Single) As Boolean

        Dim X1 As Single
        Dim X2 As Single
        Dim X3 As Single
        Dim X4 As Single

        Dim Y1 As Single
        Dim Y2 As Single
        Dim Y3 As Single
        Dim Y4 As Single

        Dim Z1 As Single
        Dim Z2 As Single
        Dim Z3 As Single
        Dim Z4 As Single

        Dim Point1(2) As Single
        Dim Point2(2) As Single

        Dim Index1 As Long = MinIndexF
        Dim Index2 As Long = MinIndexF + 1
        Dim Index3 As Long = MinIndexF + HLimit + 2
        Dim Index4 As Long = MinIndexF + HLimit + 3

        ' PrintCoords fills X, Y and Z for each bridge point, and AbsorbCoords writes the same
        ' values back whenever a combination fails.
        theVH.PrintCoords(Index1, X1, Y1, Z1)
        theVH.PrintCoords(Index2, X2, Y2, Z2)
        theVH.PrintCoords(Index3, X3, Y3, Z3)
        theVH.PrintCoords(Index4, X4, Y4, Z4)

        theVH.Retract(PM, Index1, False, 0.01)
        theVH.Retract(PM, Index2, True, 0.01)
        theVH.Retract(PM, Index3, False, 0.01)
        theVH.Retract(PM, Index4, True, 0.01)

        Dim Passed As Boolean = False
        Dim Failed As Boolean = False
        ' Starts at 2 so the first failure moves to 3; the skips at 4, 6 and 8 pass over subsets
        ' that leave out Index1 before Index4 comes into play.
        Dim TestCombo As Short = 2
        Do
            Passed = True

            Dim TestPoly As FlatPolygon
            ' The outline is projected again on each attempt so the test sees the latest retracted
            ' positions.
            TestPoly = TwoDPolyFromVH(PM, theVH, OrientVal, False)
            Point1(0) = TestPoly.X(Index1)
            Point1(1) = TestPoly.Y(Index1)
            Point2(0) = TestPoly.X(Index2)
            Point2(1) = TestPoly.Y(Index2)
            If TestPoly.CountLineCross(Point1, Point2, Index1, Index2) > 0 Then
                Passed = False
            End If

            If Not Passed Then
                theVH.AbsorbCoords(Index1, X1, Y1, Z1)
                theVH.AbsorbCoords(Index2, X2, Y2, Z2)
                theVH.AbsorbCoords(Index3, X3, Y3, Z3)
                theVH.AbsorbCoords(Index4, X4, Y4, Z4)
                TestCombo += 1
                If TestCombo = 4 Then TestCombo += 1
                If TestCombo = 6 Then TestCombo += 1
                If TestCombo = 8 Then TestCombo += 2
                If (TestCombo Mod 2) = 1 Then
                    theVH.Retract(PM, Index1, False, 0.01)
                End If
                If (TestCombo Mod 4) > 1 Then
                    theVH.Retract(PM, Index2, True, 0.01)
                End If
                If (TestCombo Mod 8) > 3 Then
                    theVH.Retract(PM, Index3, False, 0.01)
                End If
                If (TestCombo Mod 16) > 7 Then
                    theVH.Retract(PM, Index4, True, 0.01)
                End If
                If TestCombo > 15 Then Failed = True
            End If

            If Failed Then Return False

        Loop Until Passed

        ' Logs which subset worked whenever the first attempt with all four retracted did not.
        If TestCombo > 2 Then DBGMSG(PM, "Combo " & CStr(TestCombo) & " repaired the hole")
        Return True

    End Function

#End Region

#Region "Axillary Classes Not Exclusively Called by Other Classes"


#End Region

End Module
