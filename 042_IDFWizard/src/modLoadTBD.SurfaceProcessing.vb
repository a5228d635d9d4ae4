' Post-processes the building geometry held in PM.IDF after it has been read. It rotates vertices
' by the north angle, classifies surfaces by tilt, cuts self-crossing twists out of polygons and
' snaps near-zero coordinates to zero. It derives shared frame records from each window's pane and
' frame polygons, pairs internal surfaces with their partners and grades the links, and renames
' surfaces while remapping the references that point at them. Every routine reads and rewrites the
' same PM.IDF collections in place. TI_RotateSurfNorth overwrites NorthAngle, and
' TI_RenameSurfaces only remaps references that hold a current surface name, so both depend on
' when they run.
Option Explicit On
Imports TBD
Imports GALDAVIA

Partial Module modLoadTBD
    Public Sub TI_RotateSurfNorth(PM As clsProjectManager)

        Dim X As Single
        Dim Y As Single
        Dim tmpX As Single
        Dim tmpY As Single

        Dim vrtx As Long
        Dim srf As clsIDFSurface
        Dim fnsrf As clsIDFFenestrationSurface

        ' A north angle of exactly 0 or 360 degrees needs no rotation. Any other value is turned
        ' into negated radians below, so a second call on the same data would rotate it again.
        If PM.IDF.NorthAngle = 0.0# OrElse PM.IDF.NorthAngle = 360.0# Then Return

        ' Degrees to radians, stored back into NorthAngle itself.
        PM.IDF.NorthAngle *= 0.017453292519943295
        PM.IDF.NorthAngle = -PM.IDF.NorthAngle

        ' With angle a, X = sin(-a) and Y = cos(-a), so the update below gives x' = x·cos a −
        ' y·sin a and y' = y·cos a + x·sin a. For a = 90, the point (1,0) goes to (0,1). Heights
        ' (index 2) are untouched.
        X = CSng(Math.Sin(PM.IDF.NorthAngle))
        Y = CSng(Math.Cos(PM.IDF.NorthAngle))

        For Each srf In PM.IDF.Surfaces
            For vrtx = 0 To srf.noVertices - 1
                tmpX = srf.VH(vrtx, 0)
                tmpY = srf.VH(vrtx, 1)
                ' tmpX and tmpY hold the old values, so both new coordinates are computed from the
                ' unrotated point.
                srf.VH(vrtx, 0) = (tmpX * Y) + (tmpY * X)
                srf.VH(vrtx, 1) = (tmpY * Y) - (tmpX * X)
            Next
            ' Rotation can leave vertices that PurgeRedundant removes. Fenestration holders below
            ' are rotated but not purged.
            srf.VH.PurgeRedundant()
        Next srf

        For Each fnsrf In PM.IDF.FenestrationSurfaces
            ' The pane and frame holders are both walked with the window's noVertices, so they are
            ' expected to have the same vertex count.
            For vrtx = 0 To fnsrf.noVertices - 1

                tmpX = fnsrf.FrVH(vrtx, 0)
                tmpY = fnsrf.FrVH(vrtx, 1)
                fnsrf.FrVH(vrtx, 0) = (tmpX * Y) + (tmpY * X)
                fnsrf.FrVH(vrtx, 1) = (tmpY * Y) - (tmpX * X)

                tmpX = fnsrf.PaVH(vrtx, 0)
                tmpY = fnsrf.PaVH(vrtx, 1)
                fnsrf.PaVH(vrtx, 0) = (tmpX * Y) + (tmpY * X)
                fnsrf.PaVH(vrtx, 1) = (tmpY * Y) - (tmpX * X)
            Next
        Next fnsrf

    End Sub

    ''' <summary>
    ''' Classifies each surface from its inclination in degrees, using 45 and 135 as cut-offs.
    ''' Values of exactly 45 or 135 fall through to wall (4). A near-horizontal surface with
    ''' OBoundaryCondition 3 gets type 3 instead of roof.
    ''' </summary>
    Public Sub TI_IDFSurfaceTypes(PM As clsProjectManager)

        Dim Srf As clsIDFSurface

        For Each Srf In PM.IDF.Surfaces

            If Srf.Inclination < 45.0# Then
                If Srf.OBoundaryCondition = 3 Then
                    Srf.SurfaceType = 3
                Else
                    Srf.SurfaceType = 1 ' roof
                End If
            ElseIf Srf.Inclination > 135 Then
                Srf.SurfaceType = 2 ' floor
            Else
                Srf.SurfaceType = 4 ' wall
            End If

        Next

    End Sub

    ''' <summary>
    ''' Removes self-crossing "twists" from each surface polygon by flattening it to 2D and asking
    ''' modPlane for cuts. Each pass that applies a cut forces another pass, until one pass finds
    ''' nothing. Non-coplanar polygons that cannot be flattened are cut down to two vertices, which
    ''' TI_ProcessLinks later marks as ignored (type 53).
    ''' </summary>
    Public Sub TI_UntangleSurfaces(PM As clsProjectManager)

        Dim srf As clsIDFSurface
        Dim Kit As modExtraClasses.SimpleTwistCuts
        Dim KitX As modExtraClasses.BigTwistCuts
        Dim vrtx As Long
        Dim angles(1) As Single
        Dim neworientation As Single
        Dim newinclination As Single
        Dim FlatPoly As modExtraClasses.FlatPolygon = Nothing
        Dim Degree As Long
        Dim discount As Long
        Dim srfcnt As Long
        Dim UntangledOK As Boolean

        srfcnt = 0
        For Each srf In PM.IDF.Surfaces

            srfcnt += 1
            ' PurgeRedundant may drop vertices, so the count is checked again after it.
            If srf.noVertices >= 3 Then

                srf.VH.PurgeRedundant()

                If srf.noVertices >= 3 Then

                    angles = modPlane.JustAngles(srf.VH)
                    ' Adding 180 and wrapping keeps the angle in [0, 360). For example, angles(0)
                    ' = 200 gives 380, which becomes 20. The result is passed to TwoDPolyFromVH in
                    ' radians.
                    newinclination = angles(0) + 180.0#
                    neworientation = angles(1)
                    If newinclination >= 360.0# Then newinclination = newinclination - 360.0#

                    If neworientation <> 0.0# AndAlso neworientation <> 180.0# Then
                        If modMisc.AngularSeparation(newinclination, srf.Orientation) > 5 Then
                        End If
                    End If

                    ' Starting at True only lets the loop begin. Each pass resets it to False, and
                    ' either cut sets it back.
                    UntangledOK = True
                    Degree = 0
                    Do While UntangledOK

                        Degree += 1
                        UntangledOK = False

                        ' The polygon is flattened again at the top of every pass, so each pass
                        ' sees the vertices left by the previous one.
                        FlatPoly = modPlane.TwoDPolyFromVH(PM, srf.VH, newinclination * 0.017453292519943295, True)

                        If FlatPoly Is Nothing Then
                            If Not modPlane.AllPointsCoPlanar(srf.VH) Then
                                ' A surface that cannot be flattened and is not coplanar loses
                                ' vertices until only two remain. GoTo then skips the rest of its
                                ' processing.
                                Do While srf.noVertices > 2
                                    srf.VH.DropVertex(0)
                                Loop
                                Call modMisc.DBGMSG(PM, "Killed non planar surface")
                                GoTo NextWindow
                            Else
                                ' Coplanar but still not flattenable is reported as an error code
                                ' through ErrorOhHeckExport.
                                Call modMisc.ErrorOhHeckExport(PM, "5004")
                            End If
                        End If

                        Kit = New modExtraClasses.SimpleTwistCuts
                        ' The last vertex index is passed, not the count. A Nothing result means
                        ' there is no small twist to cut.
                        Kit = modPlane.CutOffSimpleTwists(FlatPoly, srf.noVertices - 1)
                        If Not Kit Is Nothing Then
                            If Degree > 1 Then Call modMisc.DBGMSG(PM, "Secondary small twist")
                            ' KitSize is an inclusive upper index. Each entry moves the vertex
                            ' before RepIndex by RepDist, then drops the vertex at RepIndex.
                            For vrtx = 0 To Kit.KitSize
                                Call srf.VH.RelocateVertex(Kit.RepIndex(vrtx) - 1, Kit.RepDist(vrtx))
                                Call srf.VH.DropVertex(Kit.RepIndex(vrtx))
                            Next vrtx
                            srf.VH.PurgeRedundant()
                            UntangledOK = True
                        End If

                        KitX = New modExtraClasses.BigTwistCuts

                        ' Big twists are looked for in the same flattened polygon that was used
                        ' for the small-twist search in this pass.
                        KitX = modPlane.CutOffBigTwists(PM, FlatPoly, srf.noVertices - 1)
                        If Not KitX Is Nothing Then
                            If Degree > 1 Then Call modMisc.DBGMSG(PM, "Secondary big twist")
                            For vrtx = 0 To KitX.KitSize
                                Call srf.VH.RelocateVertex(KitX.RepIndex(vrtx), KitX.RepDist(vrtx))
                                ' Each pass drops the vertex just after RepIndex. Later vertices
                                ' shift down after each drop, so SevIndex+1 consecutive vertices
                                ' go in total.
                                For discount = 0 To KitX.SevIndex(vrtx)
                                    Call srf.VH.DropVertex(CLng(KitX.RepIndex(vrtx)) + 1, True)
                                Next
                            Next vrtx
                            srf.VH.PurgeRedundant() : UntangledOK = True
                            FlatPoly = modPlane.TwoDPolyFromVH(PM, srf.VH, newinclination * 0.017453292519943295, True)
                        End If

                    Loop

                    FlatPoly = Nothing
                End If

            End If

NextWindow:
        Next srf

    End Sub

    ''' <summary>
    ''' Snaps near-zero coordinates to exactly 0 in every surface polygon and in both pane and frame
    ''' polygons of every window. Each holder is read, passed ByRef to FlattenVH and assigned back.
    ''' </summary>
    Public Sub TI_FlattenAroundZero(PM As clsProjectManager)

        Dim Srf As clsIDFSurface
        Dim Fen As clsIDFFenestrationSurface
        Dim VH As clsIDFVertexHolder

        For Each Srf In PM.IDF.Surfaces

            VH = Srf.VH
            FlattenVH(VH)
            Srf.VH = VH

        Next

        For Each Fen In PM.IDF.FenestrationSurfaces

            VH = Fen.PaVH
            FlattenVH(VH)
            Fen.PaVH = VH

            VH = Fen.FrVH
            FlattenVH(VH)
            Fen.FrVH = VH

        Next

    End Sub

    ''' <summary>
    ''' Sets any x, y or z within 1e-6 of zero to 0, leaving every other value alone. For example,
    ''' -5e-7 becomes 0 while 2e-6 is kept. An empty holder leaves the loop with nothing to do.
    ''' </summary>
    Public Sub FlattenVH(ByRef myVH As clsIDFVertexHolder)

        Dim numVerts As Long
        Dim vrtxctr As Long
        Dim vrtxdex As Short
        Dim tmp As Single

        numVerts = myVH.NumVerts
        For vrtxctr = 0 To numVerts - 1
            For vrtxdex = 0 To 2

                tmp = Math.Abs(myVH(vrtxctr, vrtxdex))
                If tmp < 0.000001 Then myVH(vrtxctr, vrtxdex) = 0.0#

            Next vrtxdex
        Next vrtxctr

    End Sub

    ''' <summary>
    ''' Makes each window polygon face away from its parent's recorded direction, and turns framed
    ''' windows into shared frame records. A pane whose computed angle lies within 5 degrees of the
    ''' parent's is reversed. One within 5 degrees of the parent ±180 is kept, and anything else is
    ''' only logged. For horizontal parents (inclination 0 or 180) the inclination is compared,
    ''' otherwise the orientation.
    ''' </summary>
    Public Sub TI_ProcessFrames(PM As clsProjectManager)

        Dim Fen As clsIDFFenestrationSurface
        Dim XX As Single
        Dim YY As Single
        Dim Frm1 As clsIDFFrame
        Dim Frm2 As clsIDFFrame
        Dim tmpbool As Boolean
        Dim Con As clsIDFConstruction
        Dim ParentZoneIndex As Long
        Dim tlen As Long
        Dim FD() As Single
        Dim FR() As Single ' frame result array
        Dim ParentOr As Single
        Dim ParentIn As Single

        For Each Fen In PM.IDF.FenestrationSurfaces

            ' From its use here, AnglesAndArea returns orientation in element 0, inclination in 1
            ' and a third value used as the area in 2.
            ReDim FD(2)
            ReDim FR(2)

            With Fen

                ParentOr = .ParentSurface(PM).Orientation
                ParentIn = .ParentSurface(PM).Inclination

                If .FrameAndDividerName = "" Then

                    ' there is no frame.  Is the polygon flipped over?
                    FD = modPlane.AnglesAndArea(PM, .PaVH)

                    If ParentIn = 0.0# OrElse ParentIn = 180.0# Then
                        If IsWithin(5.0F, FD(1), ParentIn) Then
                            Call modPlane.ReverseVertices(.PaVH)
                        ElseIf Not IsWithin(5.0F, FD(1), ParentIn + 180.0#) AndAlso
                            Not IsWithin(5.0F, FD(1), ParentIn - 180.0#) Then
                            Call modMisc.DBGMSG(PM, "Window inclination does not match parent surface!")
                        End If
                    Else
                        If IsWithin(5.0F, FD(0), ParentOr) Then
                            Call modPlane.ReverseVertices(.PaVH)
                        ElseIf Not IsWithin(5.0F, FD(0), ParentOr + 180.0#) AndAlso
                            Not IsWithin(5.0F, FD(0), ParentOr - 180.0#) Then
                            Call modMisc.DBGMSG(PM, "Window orientation does not match parent surface!")
                        End If
                    End If

                Else

                    ' A new frame record is built for each framed window and is only added if no
                    ' equal frame already exists.
                    Frm1 = New clsIDFFrame
                    Frm1.Name = .FrameAndDividerName

                    ' there is a frame.  Does the visible polygon appear to be flipped over?
                    FD = modPlane.AnglesAndArea(PM, .PaVH)

                    ' and the extended polygon
                    FR = modPlane.AnglesAndArea(PM, .FrVH)

                    If ParentIn = 0.0# OrElse ParentIn = 180.0# Then
                        If IsWithin(5.0F, FD(1), ParentIn) Then
                            ' Pane and frame are reversed together, so the two polygons keep the
                            ' same winding.
                            Call modPlane.ReverseVertices(.PaVH)
                            Call modPlane.ReverseVertices(.FrVH)
                        ElseIf Not IsWithin(5.0F, FD(1), ParentIn + 180.0#) AndAlso
                            Not IsWithin(5.0F, FD(1), ParentIn - 180.0#) Then
                            Call modMisc.DBGMSG(PM, "Window inclination does not match parent surface!")
                        End If
                    Else
                        If IsWithin(5.0F, FD(0), ParentOr) Then
                            Call modPlane.ReverseVertices(.PaVH)
                            Call modPlane.ReverseVertices(.FrVH)
                        ElseIf Not IsWithin(5.0F, FD(0), ParentOr + 180.0#) AndAlso
                            Not IsWithin(5.0F, FD(0), ParentOr - 180.0#) Then
                        End If
                    End If

                    ' Now we've got a consistent set of data, and can get the A-D and J-G distances
                    If FD(1) = 0.0# OrElse FD(1) = 180.0# Then
                        ' For a horizontal pane, its width is the plan length of the edge from
                        ' vertex 0 to vertex 1.
                        XX = Hypot(.PaVH(1, 0) - .PaVH(0, 0), .PaVH(1, 1) - .PaVH(0, 1))
                    Else
                        Dim tmpY1 As Single
                        Dim tmpY2 As Single
                        ' Only the first four vertices are read, so this branch expects at least
                        ' four. tmpY1 − tmpY2 is the pane's vertical span.
                        tmpY1 = System.Math.Max(System.Math.Max(.PaVH(0, 2), .PaVH(1, 2)), System.Math.Max(.PaVH(2, 2), .PaVH(3, 2)))
                        tmpY2 = System.Math.Min(System.Math.Min(.PaVH(0, 2), .PaVH(1, 2)), System.Math.Min(.PaVH(2, 2), .PaVH(3, 2)))
                        XX = FD(2)
                        XX = XX / (tmpY1 - tmpY2)
                        ' Area ÷ vertical span × sin(inclination) gives the width along the sloped
                        ' face. For example, slant height 2 at 30° and width 1.5 give area 3 and
                        ' span 1, so 3 ÷ 1 × 0.5 = 1.5. A vertical pane reduces to area ÷ height.
                        XX = XX * System.Math.Sin(FD(1) * System.Math.PI / 180.0#)
                    End If

                    If FR(1) = 0.0# OrElse FR(1) = 180.0# Then
                        ' The frame polygon's width YY is found the same way as the pane's XX.
                        YY = Hypot(.FrVH(1, 0) - .FrVH(0, 0), .FrVH(1, 1) - .FrVH(0, 1))
                    Else
                        Dim tmpY1 As Single
                        Dim tmpY2 As Single
                        tmpY1 = System.Math.Max(System.Math.Max(.FrVH(0, 2), .FrVH(1, 2)), System.Math.Max(.FrVH(2, 2), .FrVH(3, 2)))
                        tmpY2 = System.Math.Min(System.Math.Min(.FrVH(0, 2), .FrVH(1, 2)), System.Math.Min(.FrVH(2, 2), .FrVH(3, 2)))
                        YY = FR(2)
                        YY = YY / (tmpY1 - tmpY2)
                        YY = YY * System.Math.Sin(FR(1) * System.Math.PI / 180.0#)
                    End If

                    If XX >= YY Then
                        Call modMisc.DBGMSG(PM, "Frame thickness calc failed")
                    End If


                    ' The frame polygon spans both sides of the pane, so half the difference is
                    ' the frame width. For example, YY = 1.2 and XX = 1.0 give 0.1.
                    Frm1.FrameWidth = (YY - XX) / 2.0#
                    ' Quantises the width to 1e-5 steps, so the exact-equality width test below
                    ' matches nearly equal frames. For example, 0.123452 gives CLng(12345.7) =
                    ' 12346, which becomes 0.12346.
                    tlen = CLng((Frm1.FrameWidth * 100000.0F) + 0.5)
                    Frm1.FrameWidth = CSng(tlen / 100000.0#)
                    ' Default frame properties, kept only if no construction carries the frame's
                    ' name. Visible absorptance is never overridden.
                    Frm1.FrameConductance = 5.0#
                    Frm1.FrameEmissivity = 0.9
                    Frm1.FrameSolarAbs = 0.6
                    Frm1.FrameVisibleAbs = 1.0#

                    tmpbool = False
                    For Each Con In PM.IDF.Constructions
                        If Con.Name = .FrameAndDividerName Then
                            tmpbool = True
                            Frm1.FrameConductance = Con.ExtraExportDataConductance
                            Frm1.FrameEmissivity = Con.ExtraExportDataExtEmissivity
                            Frm1.FrameSolarAbs = Con.ExtraExportDataExtSolarAbs
                            Exit For
                        End If
                    Next
                    If Not tmpbool Then Call modMisc.DBGMSG(PM, "Didn't find a frame construction")

                    tmpbool = False
                    ' A frame is shared only when both name and width match. Otherwise it is
                    ' appended, and its index is the count before Add.
                    For ParentZoneIndex = 0 To PM.IDF.Frames.Count - 1
                        Frm2 = PM.IDF.Frames(CInt(ParentZoneIndex))
                        If Frm2.Name = Frm1.Name AndAlso Frm2.FrameWidth = Frm1.FrameWidth Then
                            tmpbool = True
                            .FrameAndDividerIndex = ParentZoneIndex
                            Exit For
                        End If
                    Next ParentZoneIndex
                    If Not tmpbool Then
                        .FrameAndDividerIndex = PM.IDF.Frames.Count
                        PM.IDF.Frames.Add(Frm1)
                    End If

                End If

            End With

        Next Fen

        ' Suffixing each frame name with its index makes same-name frames of different widths
        ' distinct. For example, two "F" frames at indices 0 and 1 become "F_0" and "F_1". This
        ' runs after the loop because matching above compares the unsuffixed names.
        For ParentZoneIndex = 0 To PM.IDF.Frames.Count - 1
            PM.IDF.Frames(CInt(ParentZoneIndex)).Name = PM.IDF.Frames(CInt(ParentZoneIndex)).Name & "_" & ParentZoneIndex
        Next ParentZoneIndex

        ' Windows with a frame take the renamed frame name through the index stored earlier.
        For Each Fen In PM.IDF.FenestrationSurfaces
            If Fen.FrameAndDividerName <> "" Then
                Fen.FrameAndDividerName = PM.IDF.Frames(CInt(Fen.FrameAndDividerIndex)).Name
            End If
        Next

    End Sub

    ''' <summary>
    ''' Resolves each surface's ParentZoneName to a zone index through modMisc.ZoneNameToIndex.
    ''' </summary>
    Public Sub TI_SurfaceZoneIndices(PM As clsProjectManager)

        Dim Srf As clsIDFSurface

        For Each Srf In PM.IDF.Surfaces

            Srf.ParentZoneIndex = modMisc.ZoneNameToIndex(PM, Srf.ParentZoneName)

        Next Srf

    End Sub

    ''' <summary>
    ''' Pairs each internal surface (boundary condition 4) with the best partner and tallies the
    ''' results by SurfaceType code. The codes are 54 plain, 53 ignored, 52 good link, 55 likely
    ''' link and 51 failed. Partners must share a construction and each must name the other's zone
    ''' in OBoundCondObjName. Orientations must differ by 180±10 degrees unless surface1 is
    ''' horizontal, and inclinations must sum to 180±10.
    ''' </summary>
    Public Sub TI_ProcessLinks(PM As clsProjectManager)

        Dim surface1 As clsIDFSurface
        Dim surface2 As clsIDFSurface
        Dim oursrf As clsIDFSurface = Nothing
        Dim MatchQuality As Single = 0.0#
        Dim LessThanTwoFiniteCount As Single = 0.0#

        Dim NumSurfaces As Long
        Dim NumLinks As Long
        Dim NumGoodLinks As Long
        Dim NumLikelyLinks As Long
        Dim NumFailedLinks As Long
        Dim NumConfidence As Long

        For Each surface1 In PM.IDF.Surfaces

            If surface1.OBoundaryCondition = 4 AndAlso modMisc.ContainsUnderscore(surface1.OBoundCondObjName) Then Continue For

            surface1.SurfaceType = 54

            ' Degenerate surfaces point at themselves and get code 53, which the tally below does
            ' not count.
            If surface1.noVertices < 3 Then
                surface1.OBoundCondObjName = surface1.Name
                surface1.SurfaceType = 53 ' ignore
            ElseIf surface1.OBoundaryCondition = 4 Then

                MatchQuality = 0.0#
                oursrf = Nothing
                LessThanTwoFiniteCount = 0.0#

                For Each surface2 In PM.IDF.Surfaces
                    If surface2.noVertices >= 3 Then
                        If (surface2 Is surface1) Then Continue For
                        If surface2.OBoundaryCondition <> 4 Then Continue For
                        If surface1.ConstructionName = surface2.ConstructionName Then
                            If surface1.OBoundCondObjName = surface2.ParentZone(PM).OurDescription Then
                                If surface2.OBoundCondObjName = surface1.ParentZone(PM).OurDescription Then
                                    If (IsWithin(10.0#, System.Math.Abs(surface1.Orientation - surface2.Orientation), 180.0#)) OrElse (surface1.Inclination = 0.0#) OrElse (surface1.Inclination = 180.0#) Then
                                        If IsWithin(10.0#, surface1.Inclination, 180.0# - surface2.Inclination) Then

                                            ' Score = 100 × orientation factor × inclination
                                            ' factor × area ratio, where each factor is 0.1 ×
                                            ' max(0, 10 − deviation in degrees). For example,
                                            ' orientations 90 and 272 (factor 0.8), inclinations
                                            ' 90 and 91 (0.9) and areas 10 and 8 (0.8) give 57.6.
                                            LessThanTwoFiniteCount = 100.0#
                                            If (surface1.Inclination <> 0.0#) AndAlso (surface1.Inclination <> 180.0#) Then
                                                LessThanTwoFiniteCount *= 0.1 * System.Math.Max(0.0F, 10.0F - System.Math.Abs(System.Math.Abs(surface1.Orientation - surface2.Orientation) - 180.0F))
                                            End If
                                            LessThanTwoFiniteCount *= 0.1 * System.Math.Max(0.0F, 10.0F - System.Math.Abs(surface1.Inclination + surface2.Inclination - 180.0F))
                                            LessThanTwoFiniteCount *= System.Math.Min(surface1.SurfaceArea, surface2.SurfaceArea) / System.Math.Max(surface1.SurfaceArea, surface2.SurfaceArea)

                                            ' The strict comparison keeps the first candidate on a
                                            ' tie and never picks a score of 0, such as a
                                            ' deviation of exactly 10 degrees.
                                            If LessThanTwoFiniteCount > MatchQuality Then
                                                MatchQuality = LessThanTwoFiniteCount
                                                oursrf = surface2
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next surface2

                ' answer time
                If oursrf Is Nothing Then
                    ' With no partner, the surface becomes boundary condition 1 against its own
                    ' zone and is counted as a failed link.
                    surface1.OBoundaryCondition = 1
                    surface1.OBoundCondObjName = surface1.ParentZoneName
                    surface1.SurfaceType = 51
                    If surface1.ConstructionName = "IRTConstruction" Then
                        Call modMisc.DBGMSG(PM, "Failed to link null BE surface")
                        Dim i As Integer = 0
                        ' Takes the first construction whose IsGlass is false. Reaching the end of
                        ' the list reports an error code through ErrorOhHeckExport.
                        Do
                            If i >= PM.IDF.Constructions.Count Then Call modMisc.ErrorOhHeckExport(PM, "5022")
                            If Not (PM.IDF.Constructions(i).IsGlass) Then Exit Do
                            i += 1
                        Loop
                        surface1.ConstructionName = PM.IDF.Constructions(i).Name
                        Call modMisc.AddCommentToLogFile(PM, modMisc.FmtStr("FMT_FailedToLinkNullReplaced", surface1.ParentZoneName, surface1.ConstructionName))
                    End If
                Else
                    ' Both surfaces of a pair point at each other and get the same code. Over 50
                    ' counts as good, so the 57.6 example is good.
                    surface1.OBoundCondObjName = oursrf.Name
                    oursrf.OBoundCondObjName = surface1.Name
                    If MatchQuality > 50.0# Then
                        surface1.SurfaceType = 52
                        oursrf.SurfaceType = 52 ' great link
                    Else
                        surface1.SurfaceType = 55
                        oursrf.SurfaceType = 55 ' likely link
                    End If
                End If

            End If

        Next

        NumSurfaces = 0#
        NumLinks = 0#
        NumGoodLinks = 0#
        NumLikelyLinks = 0#
        NumFailedLinks = 0#

        Dim str1 As String = ""
        Dim str2 As String = ""

        For Each surface1 In PM.IDF.Surfaces
            Select Case surface1.SurfaceType
                Case 54 ' floor roof or wall
                    NumSurfaces += 1
                Case 52 ' good link
                    NumSurfaces += 1
                    NumLinks += 1
                    NumGoodLinks += 1
                Case 55 ' likely link
                    NumSurfaces += 1
                    NumLinks += 1
                    NumLikelyLinks += 1
                Case 51 ' failed link
                    NumSurfaces += 1
                    NumLinks += 1
                    NumFailedLinks += 1
            End Select
        Next

        ' Links are set in pairs, so an odd count of 52 or 55 codes is only logged.
        If NumGoodLinks Mod 2 <> 0# Then Call modMisc.DBGMSG(PM, "Odd number of good links")
        If NumLikelyLinks Mod 2 <> 0# Then Call modMisc.DBGMSG(PM, "Odd number of likely links")

        ' A single failed link is left out of the totals and percentages.
        If NumFailedLinks = 1 Then
            NumLinks -= 1
            NumFailedLinks = 0
        End If

        str1 = CStr(NumSurfaces) & " surfaces (total)."
        str1 &= ControlChars.NewLine & CStr(NumLinks) & " of these are links."

        If NumLinks > 0 Then

            str1 = str1 & ControlChars.NewLine & CStr(NumGoodLinks) & " surfaces have good matches."
            str1 = str1 & ControlChars.NewLine & CStr(NumLikelyLinks) & " surfaces have likely matches."
            str1 = str1 & ControlChars.NewLine & CStr(NumFailedLinks) & " surfaces failed to link."

            ' Each count becomes a whole percentage of all links. For example, 6 good of 7 links
            ' gives 6 × 14.2857, which CLng turns into 86.
            NumGoodLinks *= 100 / NumLinks
            NumLikelyLinks *= 100 / NumLinks
            NumFailedLinks *= 100 / NumLinks
            str1 = str1 & ControlChars.NewLine & ControlChars.NewLine & CStr(NumGoodLinks) & "% GOOD"
            str1 = str1 & ControlChars.NewLine & CStr(NumLikelyLinks) & "% LIKELY"
            str1 = str1 & ControlChars.NewLine & CStr(NumFailedLinks) & "% FAIL"

            ' Confidence is good% minus twice fail%. For example, 60% good and 20% failed give 20,
            ' which grades "U". A negative result gives "Z", and exactly 100 gives "A*".
            NumConfidence = NumGoodLinks - (2 * NumFailedLinks)
            If NumConfidence = 0 Then NumConfidence = 0
            str1 = str1 & ControlChars.NewLine & ControlChars.NewLine & CStr(NumConfidence) & "% LINK CONFIDENCE RATING"

            Select Case NumConfidence
                Case 100
                    str2 = "A*"
                Case Is >= 90
                    str2 = "A"
                Case Is >= 80
                    str2 = "B"
                Case Is >= 70
                    str2 = "C"
                Case Is >= 60
                    str2 = "D"
                Case Is >= 50
                    str2 = "E"
                Case Is >= 40
                    str2 = "F"
                Case Is > 0
                    str2 = "U"
                Case Else
                    str2 = "Z"
            End Select
            str1 = str1 & ControlChars.NewLine & str2

        End If

    End Sub

    ''' <summary>
    ''' Renames each surface to its zone name + "_1_" + its list index, such as "Office_1_3". The
    ''' old and new names are kept in sNames so references can be remapped afterwards. Only
    ''' condition-4 OBoundCondObjName values and window BuildingSurfaceName values are remapped.
    ''' Values matching no old name stay as they are, and if old names repeat, the first match wins.
    ''' </summary>
    Public Sub TI_RenameSurfaces(PM As clsProjectManager)

        Dim sNames(,) As String
        Dim NumOurSrf As Long
        Dim maxdex1 As Long
        Dim dex1 As Long
        Dim Srf As clsIDFSurface
        Dim Fen As clsIDFFenestrationSurface
        Dim dex3 As Long

        NumOurSrf = PM.IDF.Surfaces.Count - 1
        ' With no surfaces the upper bound is -1, so every loop below is skipped.
        ReDim sNames(1, NumOurSrf)

        ' All surfaces are renamed before any reference is remapped. The lookup goes through
        ' sNames(0), which holds the old names, and never reads the renamed surfaces.
        For maxdex1 = 0 To NumOurSrf
            Srf = PM.IDF.Surfaces(CInt(maxdex1))
            sNames(0, CInt(maxdex1)) = Srf.Name
            sNames(1, CInt(maxdex1)) = Srf.ParentZoneName & "_1_" & maxdex1
            Srf.Name = sNames(1, CInt(maxdex1))
        Next maxdex1

        For Each Srf In PM.IDF.Surfaces

            If Srf.OBoundaryCondition = 4 Then

                For dex1 = 0 To NumOurSrf
                    If sNames(0, CInt(dex1)) = Srf.OBoundCondObjName Then

                        Srf.OBoundCondObjName = sNames(1, CInt(dex1))
                        Exit For

                    End If
                Next dex1

            End If

        Next Srf

        For Each Fen In PM.IDF.FenestrationSurfaces
            For dex3 = 0 To NumOurSrf
                If sNames(0, CInt(dex3)) = Fen.BuildingSurfaceName Then

                    Fen.BuildingSurfaceName = sNames(1, CInt(dex3))
                    Exit For

                End If
            Next dex3
        Next Fen

    End Sub

    ''' <summary>
    ''' Loads the north angle, ground temperature and TBD geometry, construction and optional
    ''' internal-condition data into PM.IDF, updating the progress display between stages. Without a
    ''' weather year, the ground temperature defaults to 10.
    ''' </summary>
    Public Sub ReadTBDData(PM As clsProjectManager, ByVal zeroBEpath As String)

        PM.IDF.NorthAngle = GetNorthAngle(PM)

        If Not PM.TBD.Building.GetWeatherYear() Is Nothing Then
            PM.IDF.GroundTemperature = PM.TBD.Building.GetWeatherYear().groundTemperature
        Else
            PM.IDF.GroundTemperature = 10
        End If

        Call modMisc.ProgStatusText2(PM, modMisc.FmtStr("LBL_ReadingGeometryData"))
        Call modMisc.ProgStageValue(PM, 0)
        Call modMisc.ProgStageShow(PM, True)
        ' Zone and surface geometry is read first, and the progress stage is set to 40 after it.
        Call ReadZoneAndSurfaceData(PM, zeroBEpath)
        Call modMisc.ProgStageValue(PM, 40)
        Call modMisc.ProgStepValue(PM, 100)

        Call modMisc.ProgStatusText2(PM, modMisc.FmtStr("LBL_ReadingConstructionData"))
        Call modMisc.ProgRefresh(PM)
        ' DoEvents lets the form repaint the progress text before the next read runs.
        System.Windows.Forms.Application.DoEvents()

        Call ReadConstructionData(PM)

        ' Internal conditions are read only when that option is set, and the stage only reaches
        ' 100 in that case.
        If PM.Options.InternalConditions = True Then
            Call modMisc.ProgStepValue(PM, 0)
            Call modMisc.ProgRefresh(PM)
            System.Windows.Forms.Application.DoEvents()

            Call ReadICData(PM)
            Call modMisc.ProgStageValue(PM, 100)
            Call modMisc.ProgStepValue(PM, 100)
            Call modMisc.ProgRefresh(PM)
            System.Windows.Forms.Application.DoEvents()
        End If

        Call modMisc.ProgStatusText2(PM, "")
        Call modMisc.ProgStepShow(PM, False)
        Call modMisc.ProgRefresh(PM)
        System.Windows.Forms.Application.DoEvents()

    End Sub

End Module
