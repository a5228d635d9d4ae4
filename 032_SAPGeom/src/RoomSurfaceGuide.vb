''' <summary>
''' Keeps parallel per-surface arrays for a room's surfaces (code character, surface, vertex holder,
''' parent and hole indices, fenestration association, altitude and area), all sized together by
''' Size and reached by index through the properties. ExcavateHole splices one perimeter hole into a
''' surface's vertex holder through a bridge segment, so the outline becomes a single polygon.
''' CleanUpGeometry then tidies every vertex holder not coded "D". CheckForSecondary reads the child
''' surface whose Parent points at a given index. Size must be set before any indexed access, since
''' every array is created there.
''' </summary>
Public Class RoomSurfaceGuide
    Dim myCode() As Char
    Dim mySurf() As TBD.RoomSurface
    Dim myVH() As SAPGeom.clsSGVertexHolder
    ''' <summary>
    ''' Index of the entry a surface belongs to; CheckForSecondary matches it against the index it
    ''' is asked about.
    ''' </summary>
    Dim myParent() As Long
    Dim myHoles() As Long
    Dim myHasParent() As Boolean
    Dim myAssocFen() As Long  'used to guide counterpart windows and doors
    Dim myAltitude() As Single  'used to assign association where non-RVs are candidates
    Dim myGreaterArea() As Single
    ''' <summary>
    ''' Default property, so indexing an instance directly reads or writes the code character;
    ''' CleanUpGeometry skips entries coded "D".
    ''' </summary>
    Default Public Property Code(Index As Long) As Char
        Get
            Return myCode(Index)
        End Get
        Set(ByVal value As Char)
            myCode(Index) = value
        End Set
    End Property
    Public Property Surf(Index As Long) As TBD.RoomSurface
        Get
            Return mySurf(Index)
        End Get
        Set(value As TBD.RoomSurface)
            mySurf(Index) = value
        End Set
    End Property
    Public Property VH(Index As Long) As SAPGeom.clsSGVertexHolder
        Get
            Return myVH(Index)
        End Get
        Set(value As SAPGeom.clsSGVertexHolder)
            myVH(Index) = value
        End Set
    End Property
    Public Property Altitude(Index As Long) As Single
        Get
            Return myAltitude(Index)
        End Get
        Set(value As Single)
            myAltitude(Index) = value
        End Set
    End Property
    Public Property GreaterArea(Index As Long) As Single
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
    ''' Size is the upper bound, not the count: setting 5 gives indices 0 to 5, and the loops below
    ''' run 0 To Size inclusive.
    ''' </summary>
    Public Property Size() As Long
        Get
            Return UBound(myCode)
        End Get
        Set(ByVal value As Long)
            ' ReDim without Preserve discards existing contents, so resizing resets every array at
            ' once and keeps them all the same length.
            ReDim myCode(value)
            ReDim myParent(value)
            ReDim mySurf(value)
            ReDim myVH(value)
            ReDim myHoles(value)
            ReDim myHasParent(value)
            ReDim myAssocFen(value)
            ReDim myAltitude(value)
            ReDim myGreaterArea(value)
        End Set
    End Property
    Public Property Holes(Index As Long) As Long
        Get
            Return myHoles(Index)
        End Get
        Set(ByVal value As Long)
            myHoles(Index) = value
        End Set
    End Property
    Public Property HasParent(Index As Long) As Boolean
        Get
            Return myHasParent(Index)
        End Get
        Set(ByVal value As Boolean)
            myHasParent(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' Merges hole HoleIndex of the surface's perimeter into its vertex holder. It finds the
    ''' shortest outer-to-hole segment that neither outline crosses, then walks out along it, round
    ''' the hole and back, giving one outline with no separate hole.
    ''' </summary>
    Public Sub ExcavateHole(SurfIndex As Long, HoleIndex As Long)

        Dim myPoly As TBD.Polygon

        myPoly = mySurf(SurfIndex).GetPerimeter.GetHole(HoleIndex)

        Dim sgvh As SAPGeom.clsSGVertexHolder
        sgvh = Me.myVH(SurfIndex)

        Dim D As Single, SmallestD As Single = 100000000.0!
        Dim OuterEntry As Long = -1
        Dim HoleEntry As Long = -1

        Dim OuterFinish As Long = sgvh.NumVerts - 1
        Dim HoleFinish As Long = 0

        ' Counts hole points until GetPoint returns Nothing, leaving HoleFinish as the last valid
        ' index; four points give 3.
        Do Until myPoly.GetPoint(HoleFinish + 1) Is Nothing
            HoleFinish = HoleFinish + 1
        Loop

        Dim i As Long, j As Long
        Dim x() As Single, y() As Single

        Dim outer2d As SAPGeom.clsFlatPolygon

        outer2d = modRoomGeom.TwoDPolyFromVH(sgvh)

        Dim sgvhHole As New SAPGeom.clsSGVertexHolder
        ' The outer first vertex is prepended before flattening and then dropped from both the
        ' holder and the flat polygon, so inner2d index j matches hole point j.
        sgvhHole.InsertVertex(0, sgvh(0, 0), sgvh(0, 1), sgvh(0, 2))

        For j = 0 To HoleFinish
            Dim TP As TBD.TasPoint = myPoly.GetPoint(j)
            sgvhHole.InsertVertex(j + 1, TP.x, TP.y, TP.z)
        Next

        Dim inner2d As SAPGeom.clsFlatPolygon
        inner2d = modRoomGeom.TwoDPolyFromVH(sgvhHole)
        sgvhHole.DropVertex(0)
        inner2d.DropCoord(0)

        ReDim x(1)
        ReDim y(1)

        For i = 0 To OuterFinish
            ' x holds the outer vertex and y the hole vertex, the two ends of the candidate
            ' bridge.
            x(0) = outer2d(i)
            x(1) = outer2d.y(i)

            For j = 0 To HoleFinish
                D = Hypot(outer2d(i) - inner2d(j), outer2d.y(i) - inner2d.y(j))
                ' The cheap distance test runs first; a closer pair is kept only if TestLineCross
                ' reports false for both polygons.
                If D < SmallestD Then
                    y(0) = inner2d(j)
                    y(1) = inner2d.y(j)

                    If Not outer2d.TestLineCross(x, y, i) Then
                        If Not inner2d.TestLineCross(x, y, j) Then
                            SmallestD = D
                            OuterEntry = i
                            HoleEntry = j
                        End If
                    End If
                End If
            Next
        Next

        ' The starting value still being there means no pair passed the tests.
        If SmallestD = 100000000.0! Then
            ErrorAndExit("Failed to interpret room geometry.")
            Exit Sub
        End If


        Dim xHE As Single, yHE As Single, zHE As Single

        xHE = sgvh(OuterEntry, 0)
        yHE = sgvh(OuterEntry, 1)
        zHE = sgvh(OuterEntry, 2)

        ' Backup of the outline before splicing, restored if the first hole direction is rejected.
        Dim vhh As New SAPGeom.clsSGVertexHolder
        vhh.CopyVH(sgvh)

        Dim TPFromHole As TBD.TasPoint
        TPFromHole = myPoly.GetPoint(HoleEntry)
        ' Every insert goes at OuterEntry, pushing earlier ones later, so the final order is the
        ' reverse of insertion. With four hole points and HoleEntry 2 the outline reads: outer
        ' vertex, hole 2, 3, 0, 1, 2, then the original outer vertex.
        sgvh.InsertVertex(OuterEntry, TPFromHole.x, TPFromHole.y, TPFromHole.z)

        Dim HoleIndex2 As Long
        For i = HoleFinish To 0 Step -1
            ' Wraps the index around the hole: with HoleFinish 3 and HoleEntry 2, i = 3 gives 5 -
            ' 4 = 1.
            HoleIndex2 = i + HoleEntry
            If HoleIndex2 > HoleFinish Then
                HoleIndex2 = HoleIndex2 - (HoleFinish + 1)
            End If
            TPFromHole = myPoly.GetPoint(HoleIndex2)
            sgvh.InsertVertex(OuterEntry, TPFromHole.x, TPFromHole.y, TPFromHole.z)
        Next i

        sgvh.InsertVertex(OuterEntry, xHE, yHE, zHE)

        If sgvh.AllowColocation = False Then
            If RetractHole(sgvh, OuterEntry, HoleFinish) = False Then
                DBGMSG("Reverse hole")
                ' Restores the outline and inserts in ascending order, which walks the hole the
                ' other way; for the same example this gives outer vertex, hole 2, 1, 0, 3, 2,
                ' then the original outer vertex.
                sgvh.CopyVH(vhh)

                For i = 0 To HoleFinish
                    HoleIndex2 = i + HoleEntry
                    If HoleIndex2 > HoleFinish Then
                        HoleIndex2 = HoleIndex2 - (HoleFinish + 1)
                    End If
                    TPFromHole = myPoly.GetPoint(HoleIndex2)
                    sgvh.InsertVertex(OuterEntry, TPFromHole.x, TPFromHole.y, TPFromHole.z)
                Next

                TPFromHole = myPoly.GetPoint(HoleEntry)
                sgvh.InsertVertex(OuterEntry, TPFromHole.x, TPFromHole.y, TPFromHole.z)
                sgvh.InsertVertex(OuterEntry, xHE, yHE, zHE)

                If RetractHole(sgvh, OuterEntry, HoleFinish) = False Then
                    ErrorAndExit("Failed to interpret room geometry.")
                End If
            End If
        End If

    End Sub

    'indexing stuff
    Public Function SurfToIndex(ByVal trySurf As TBD.RoomSurface) As Long

        Dim i As Long

        ' Compares by reference; if no entry matches, the function returns its default of 0.
        For i = 0 To Size()
            If trySurf Is Me.mySurf(i) Then
                SurfToIndex = i
                Exit Function
            End If
        Next


    End Function
    Public Sub CleanUpGeometry()

        Dim i As Long

        For i = 0 To Size()
            ' Stops once any earlier step has set ErrorState.
            If ErrorState Then
                Exit For
            End If
            If Not CStr(Me.myCode(i)) = "D" Then
                With myVH(i)
                    .PurgeRedundant(False)
                    ' Each purge can drop vertices, so the count is rechecked before each further
                    ' step.
                    If .NumVerts >= 3 Then
                        .HandleSplits(0.01)
                        .PurgeRedundant(False)
                        If .NumVerts >= 3 Then
                            ' Only surfaces with inclination 90 are smoothed, using the first
                            ' value JustAngles returns for the holder; a wall reduced below three
                            ' vertices skips disentangling.
                            If Me.Surf(i).zoneSurface.inclination = 90 Then
                                myVH(i).SmoothOutWallVH(JustAngles(myVH(i))(0))
                                myVH(i).PurgeRedundant(False)
                                If .NumVerts < 3 Then
                                    Continue For
                                End If
                            Else
                                'surface is horizontal or sloping...
                            End If
                            ' Reached by horizontal and sloping surfaces, and by walls still
                            ' holding three or more vertices after smoothing.
                            modRoomGeom.DisentangleVH(myVH(i), False)
                            myVH(i).PurgeRedundant(False)
                        End If
                    End If
                End With
            End If
        Next

    End Sub
    ''' <summary>
    ''' Fills the secondary fields of surveySurface from the first other surface whose Parent equals
    ''' ThisIndex, then stops; if none matches, surveySurface is left unchanged.
    ''' </summary>
    Public Sub CheckForSecondary(ThisIndex As Integer, ByRef surveySurface As SAPGeom.clsSurveySurface)

        Dim i As Integer

        For i = 0 To Size()
            If Not (i = ThisIndex) Then
                If Not Surf(i) Is Nothing Then
                    If Me.Parent(i) = ThisIndex Then
                        If Surf(i).zoneSurface.buildingElement.GetConstruction Is Nothing Then
                            ' A building element with no construction records "N/A".
                            surveySurface.SecondaryConsName = "N/A"
                        Else
                            surveySurface.SecondaryConsName = Surf(i).zoneSurface.buildingElement.GetConstruction.name
                        End If
                        surveySurface.SecondaryBEName = Surf(i).zoneSurface.buildingElement.name
                        ' Child area over its GreaterArea entry: area 2 over 10 gives 0.2.
                        surveySurface.SecondaryBEFraction = Surf(i).area / GreaterArea(i)
                        Exit Sub
                    End If
                End If
            End If
        Next

    End Sub

End Class
