Partial Module modAnalyse

    ' Two edges closer than this at both ends are one junction.
    Private Const BridgeTolerance As Single = 0.01

    ''' <summary>
    ''' Builds a bridge for every pair of surface edges that meet along the same line. Where one
    ''' edge shares an end with a longer colinear edge, a dart is thrown into the longer edge at
    ''' the shorter edge's other end, so the two become one junction and the rest stays open.
    ''' </summary>
    Public Sub FindDwellingBridges(myDwel As clsSGDwelling)
        Dim NS As Integer = myDwel.NumSurfaces
        Dim Repeat As Boolean
        Do
            Repeat = False
            For s1 = 0 To NS - 1
                Dim Surf1 As clsSGSurface = myDwel.Surface(s1)
                If Surf1.Ignore OrElse Surf1.VH.NumVerts < 3 Then Continue For
                For s2 = s1 + 1 To NS - 1
                    Dim Surf2 As clsSGSurface = myDwel.Surface(s2)
                    If Surf2.Ignore OrElse Surf2.VH.NumVerts < 3 Then Continue For
                    For e1 As Integer = 0 To CInt(Surf1.VH.NumVerts) - 1
                        If Surf1(e1) Then Continue For
                        Dim Line1(,) As Single = GetLineFromVH(Surf1.VH, e1)
                        For e2 As Integer = 0 To CInt(Surf2.VH.NumVerts) - 1
                            If Surf2(e2) Then Continue For
                            Dim Line2(,) As Single = GetLineFromVH(Surf2.VH, e2)
                            If LineEndsMatch(Line1, Line2, BridgeTolerance) OrElse LineEndsMatchBackwards(Line1, Line2, BridgeTolerance) Then
                                AddBridge(myDwel, s1, s2, Line1)
                                Surf1(e1) = True
                                Surf2(e2) = True
                                Exit For
                            ElseIf LinesAreColinearWithOverlapAndOneMatch(Line1, Line2, BridgeTolerance) Then
                                ' The shorter edge's free end is targeted onto the longer edge.
                                Dim Thrown As Boolean
                                If LineLength(Line1) > LineLength(Line2) Then
                                    Dim Free As Integer = If(LineEndsAreWithin3D(BridgeTolerance, Line2, 0, Line1, 1) OrElse LineEndsAreWithin3D(BridgeTolerance, Line2, 0, Line1, 0), 1, 0)
                                    Thrown = Surf1.InsertSmartDartAfter(e1, Line2(Free, 0), Line2(Free, 1), Line2(Free, 2), BridgeTolerance)
                                Else
                                    Dim Free As Integer = If(LineEndsAreWithin3D(BridgeTolerance, Line1, 0, Line2, 1) OrElse LineEndsAreWithin3D(BridgeTolerance, Line1, 0, Line2, 0), 1, 0)
                                    Thrown = Surf2.InsertSmartDartAfter(e2, Line1(Free, 0), Line1(Free, 1), Line1(Free, 2), BridgeTolerance)
                                End If
                                If Thrown Then
                                    Repeat = True
                                    Exit For
                                End If
                            End If
                        Next
                        If Repeat Then Exit For
                    Next
                    If Repeat Then Exit For
                Next
                If Repeat Then Exit For
            Next
        Loop While Repeat And Not ErrorState
    End Sub

    Private Sub AddBridge(myDwel As clsSGDwelling, s1 As Integer, s2 As Integer, Line1(,) As Single)
        Dim myBridge As New clsSGBridge()
        myBridge.ParentDwellingIndex = myDwel.MasterID
        myBridge(0) = s1
        myBridge(1) = s2
        myBridge.StartPoint = {Line1(0, 0), Line1(0, 1), Line1(0, 2)}
        myBridge.EndPoint = {Line1(1, 0), Line1(1, 1), Line1(1, 2)}
        myBridge.Length = LineLength(Line1)
        myBridge.TestHoriz()
        myBridge.TestConvex()
        myDwel.AddBridgeLast(myBridge)
    End Sub

    ''' <summary>
    ''' Every edge of a surface that no bridge has claimed is a junction that could not be
    ''' resolved: its length is added to the dwelling's failed bridge length.
    ''' </summary>
    Public Sub IdentifyDwellingMissingBridges(myDwel As clsSGDwelling)
        For s = 0 To myDwel.NumSurfaces - 1
            Dim mySurf As clsSGSurface = myDwel.Surface(s)
            If mySurf.Ignore OrElse mySurf.VH Is Nothing Then Continue For
            For e As Integer = 0 To CInt(mySurf.VH.NumVerts) - 1
                If Not mySurf(e) Then
                    myDwel.FailedBridgeLength += LineLength(GetLineFromVH(mySurf.VH, e))
                    AddDebugCommentToLogFile("INFO: No bridge found for an edge of surface " & mySurf.TBDCode & " in dwelling " & myDwel.Name & ".")
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The edges of each window and door in a surface are bridges of that surface alone: the
    ''' top edge a lintel (E2), the bottom a sill (E3), the others jambs (E4).
    ''' </summary>
    Public Sub FindDwellingWindowBridges(myDwel As clsSGDwelling)
        For s = 0 To myDwel.NumSurfaces - 1
            Dim mySurf As clsSGSurface = myDwel.Surface(s)
            If mySurf.Ignore Then Continue For
            For w = 0 To mySurf.NumWindows - 1
                Dim myWin As clsSGWindow = mySurf.Windows(w)
                If myWin.Ignore OrElse myWin.VH Is Nothing OrElse myWin.VH.NumVerts < 3 Then Continue For
                Dim Top As Single = myWin.VH.MaxZ(), Bottom As Single = myWin.VH.MinZ()
                For e As Integer = 0 To CInt(myWin.VH.NumVerts) - 1
                    Dim myLine(,) As Single = GetLineFromVH(myWin.VH, e)
                    Dim myBridge As New clsSGBridge()
                    myBridge.ParentDwellingIndex = myDwel.MasterID
                    myBridge(0) = s
                    myBridge.StartPoint = {myLine(0, 0), myLine(0, 1), myLine(0, 2)}
                    myBridge.EndPoint = {myLine(1, 0), myLine(1, 1), myLine(1, 2)}
                    myBridge.Length = LineLength(myLine)
                    myBridge.TestHoriz()
                    Dim Opening As String = If(myWin.IsDoor(), "Door", "Window")
                    If myBridge.IsHorizontal AndAlso IsWithin(BridgeTolerance, myLine(0, 2), Top) AndAlso Top - Bottom > BridgeTolerance Then
                        myBridge.BridgeType = sapBridgeType.E2
                        myBridge.Description = Opening & " lintel"
                    ElseIf myBridge.IsHorizontal AndAlso IsWithin(BridgeTolerance, myLine(0, 2), Bottom) Then
                        myBridge.BridgeType = sapBridgeType.E3
                        myBridge.Description = Opening & " sill"
                    Else
                        myBridge.BridgeType = sapBridgeType.E4
                        myBridge.Description = Opening & " jamb"
                    End If
                    myBridge.RefreshExtraDetails()
                    myDwel.AddBridgeLast(myBridge)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' An internal floor or ceiling whose partner face (same zone-surface GUIDs, swapped) is in
    ''' this dwelling takes the partner's storey as its link storey, where the party-wall check
    ''' left none.
    ''' </summary>
    Public Sub ResolveDwellingInternalFloorBridges(myDwel As clsSGDwelling)
        For s = 0 To myDwel.NumSurfaces - 1
            Dim mySurf As clsSGSurface = myDwel.Surface(s)
            If mySurf.Ignore OrElse mySurf.LinkStoreyIndex <> -1 Then Continue For
            If mySurf.DetailedType <> sapDetailedType.InternalFloor AndAlso mySurf.DetailedType <> sapDetailedType.InternalCeiling Then Continue For
            For t = 0 To myDwel.NumSurfaces - 1
                Dim jSurf As clsSGSurface = myDwel.Surface(t)
                If t <> s AndAlso jSurf.ZoneSurfaceGUID1 = mySurf.ZoneSurfaceGUID2 AndAlso jSurf.ZoneSurfaceGUID2 = mySurf.ZoneSurfaceGUID1 Then
                    mySurf.LinkStoreyIndex = jSurf.StoreyIndex
                    jSurf.LinkStoreyIndex = mySurf.StoreyIndex
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Takes out of the geometry every internal floor and ceiling of this element between the two
    ''' storeys (either way round): they are ignored from here on.
    ''' </summary>
    Public Sub RemoveInternalFloor(myDwel As clsSGDwelling, StoreyIndex As Integer, LinkStoreyIndex As Integer, BEGuid As String)
        For s = 0 To myDwel.NumSurfaces - 1
            Dim mySurf As clsSGSurface = myDwel.Surface(s)
            If mySurf.Ignore Then Continue For
            If mySurf.DetailedType <> sapDetailedType.InternalFloor AndAlso mySurf.DetailedType <> sapDetailedType.InternalCeiling Then Continue For
            If mySurf.BEGuid <> BEGuid Then Continue For
            If (mySurf.StoreyIndex = StoreyIndex AndAlso mySurf.LinkStoreyIndex = LinkStoreyIndex) OrElse
               (mySurf.StoreyIndex = LinkStoreyIndex AndAlso mySurf.LinkStoreyIndex = StoreyIndex) Then
                mySurf.Ignore = True
            End If
        Next
    End Sub

End Module
