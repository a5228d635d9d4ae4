Module modZoneSurvey

    ''' <summary>
    ''' Reads one TBD zone into the survey: its name, GUID, floor area and volume; a survey
    ''' surface for each room surface of the zone (with its outline, element, angles and boundary
    ''' condition), and a survey window for each opening hung in one of those surfaces. Surfaces of
    ''' ghost elements and of window frames are not surveyed.
    ''' </summary>
    Public Sub ConductZoneSurvey(tbdZone As TBD.zone, surveyZone As clsSurveyZone, dwellingName As String)
        surveyZone.Name = tbdZone.name
        surveyZone.Description = tbdZone.description
        surveyZone.GUID = tbdZone.GUID
        surveyZone.ParentDwellingName = dwellingName
        surveyZone.FloorArea = tbdZone.floorArea
        surveyZone.Volume = tbdZone.volume

        Dim RmIndex As Integer = 0
        Do Until tbdZone.GetRoom(RmIndex) Is Nothing
            Dim myRoom As TBD.room = tbdZone.GetRoom(RmIndex)
            Dim Count As Integer = 0
            Do Until myRoom.GetSurface(Count) Is Nothing
                Count += 1
            Loop
            If Count = 0 Then RmIndex += 1 : Continue Do

            ' Codes: S a surface of the zone, W an opening hung in a surface, F an opening
            ' with a hole (a frame round its pane), P a pane in such a frame, D nothing to use.
            Dim Guide As New RoomSurfaceGuide()
            Guide.Size = Count - 1
            For i = 0 To Count - 1
                Dim RS As TBD.RoomSurface = myRoom.GetSurface(i)
                Guide.Surf(i) = RS
                Guide.Parent(i) = -2
                If RS.GetPerimeter Is Nothing OrElse RS.GetPerimeter.GetFace Is Nothing OrElse RS.zoneSurface Is Nothing Then
                    Guide(i) = "D"c
                    Continue For
                End If
                Dim vh As New clsSGVertexHolder()
                vh.CopyTBDPoly(RS.GetPerimeter.GetFace)
                vh.ReportedName = tbdZone.name
                Guide.VH(i) = vh
                Guide.Altitude(i) = RS.zoneSurface.altitude
                Guide.GreaterArea(i) = RS.area
                Dim h As Integer = 0
                Do Until RS.GetPerimeter.GetHole(h) Is Nothing
                    h += 1
                Loop
                Guide.Holes(i) = h
                If RS.parentSurface Is Nothing Then
                    Guide(i) = "S"c
                Else
                    Guide.HasParent(i) = True
                    Guide.Parent(i) = Guide.SurfToIndex(RS.parentSurface)
                    Guide(i) = If(h > 0, "F"c, "W"c)
                End If
            Next
            ' A pane lies in its frame: a W whose parent also holds an F at its altitude hangs in
            ' that F.
            For i = 0 To Count - 1
                If Guide(i) <> "W"c Then Continue For
                For j = 0 To Count - 1
                    If Guide(j) = "F"c AndAlso Guide.Parent(j) = Guide.Parent(i) AndAlso IsWithin(0.001, Guide.Altitude(i), Guide.Altitude(j)) Then
                        Guide.Parent(i) = j
                        Guide(i) = "P"c
                        Exit For
                    End If
                Next
            Next

            ' Holes that no opening fills are cut into their surface.
            For i = 0 To Count - 1
                If Guide(i) <> "S"c Then Continue For
                Dim Filled As Integer = 0
                For j = 0 To Count - 1
                    If Guide.Parent(j) = i AndAlso (Guide(j) = "W"c OrElse Guide(j) = "F"c) Then Filled += 1
                Next
                If Filled = 0 Then
                    For h = 0 To CInt(Guide.Holes(i)) - 1
                        Guide.ExcavateHole(i, h)
                    Next
                End If
            Next
            If ErrorState Then Exit Sub
            Guide.CleanUpGeometry()
            If ErrorState Then Exit Sub

            For i = 0 To Count - 1
                If Guide(i) <> "S"c Then Continue For
                Dim ZS As TBD.zoneSurface = Guide.Surf(i).zoneSurface
                If ZS.buildingElement.ghost <> 0 OrElse Right(ZS.buildingElement.name, 6) = "-frame" Then Continue For
                Dim Surf As New clsSurveySurface()
                Surf.Name = SurveySurfaceName(ZS, RmIndex, i)
                Surf.BEName = ZS.buildingElement.name
                Surf.BEGuid = ZS.buildingElement.GUID
                Surf.ParentZoneName = tbdZone.name
                Surf.VH = Guide.VH(i)
                Surf.Orientation = ZS.orientation
                Surf.Inclination = ZS.inclination
                Surf.ZoneSurfaceGUID1 = ZS.GUID
                Surf.OBoundCondObjName = ""
                Select Case ZS.type
                    Case TBD.SurfaceType.ltEXTERIOR_WALL
                        Surf.OBoundaryCondition = "Outdoors"
                    Case TBD.SurfaceType.ltUNDERGROUND_WALL
                        Surf.OBoundaryCondition = "Ground"
                    Case TBD.SurfaceType.ltINTERIOR_WALL
                        Surf.OBoundaryCondition = "Internal"
                    Case TBD.SurfaceType.ltROOF_CEILING
                        ' A link into a zone left out of the survey is outdoors.
                        If ZS.linkSurface Is Nothing OrElse ZS.linkSurface.zone.fixedConvectionCoefficient = -1 Then
                            Surf.OBoundaryCondition = "Outdoors"
                        Else
                            Surf.OBoundaryCondition = "Surface"
                            Surf.OBoundCondObjName = ZS.linkSurface.zone.name
                            Surf.LinkZoneGUID = ZS.linkSurface.zone.GUID
                            Surf.ZoneSurfaceGUID2 = ZS.linkSurface.GUID
                        End If
                    Case Else
                        Surf.OBoundaryCondition = "Adiabatic"
                End Select
                Guide.CheckForSecondary(i, Surf)
                surveyZone.Surfaces.Add(Surf)
            Next

            For i = 0 To Count - 1
                If Guide(i) <> "W"c AndAlso Guide(i) <> "P"c Then Continue For
                Dim Host As Integer = CInt(Guide.Parent(i))
                If Guide(i) = "P"c Then Host = CInt(Guide.Parent(Host))
                If Host < 0 OrElse Guide(Host) <> "S"c Then Continue For
                Dim PaneBE As TBD.buildingElement = Guide.Surf(i).zoneSurface.buildingElement
                Dim Win As New clsSurveyWindow()
                Win.Name = SurveySurfaceName(Guide.Surf(i).zoneSurface, RmIndex, i)
                Win.HostSurfaceName = SurveySurfaceName(Guide.Surf(Host).zoneSurface, RmIndex, Host)
                Win.BEName = If(Right(PaneBE.name, 5) = "-pane", Trim(Left(PaneBE.name, PaneBE.name.Length - 5)), PaneBE.name)
                Win.BEGUID = PaneBE.GUID
                Win.PaneVH = Guide.VH(i)
                Win.PaneArea = Guide.Surf(i).area
                If PaneBE.GetConstruction IsNot Nothing Then Win.PaneConstructionName = PaneBE.GetConstruction.name
                If Guide(i) = "P"c Then
                    Dim Frame As Integer = CInt(Guide.Parent(i))
                    Win.FrameVH = Guide.VH(Frame)
                    Win.FrameArea = Guide.Surf(Frame).area - Win.PaneArea
                    Dim FrameBE As TBD.buildingElement = Guide.Surf(Frame).zoneSurface.buildingElement
                    If FrameBE.GetConstruction IsNot Nothing Then Win.FrameConstructionName = FrameBE.GetConstruction.name
                Else
                    Win.FrameVH = Guide.VH(i)
                    Win.FrameArea = 0
                End If
                surveyZone.Windows.Add(Win)
            Next
            RmIndex += 1
        Loop
    End Sub

    ' The survey name of a room surface, unique in the building.
    Private Function SurveySurfaceName(ZS As TBD.zoneSurface, RmIndex As Integer, Index As Integer) As String
        Return ZS.GUID & "_" & RmIndex & "_" & Index
    End Function

    ''' <summary>
    ''' Each survey surface's outline is wound so that its normal agrees with the surface's
    ''' orientation and inclination: an outline whose normal points the other way is reversed.
    ''' </summary>
    Public Sub CorrectSurfaceOrientations()
        For Each Dwelling As clsSurveyDwelling In mySurveyData
            For Each Zone As clsSurveyZone In Dwelling.Zones
                For Each Surface As clsSurveySurface In Zone.Surfaces
                    If Surface.VH.NumVerts < 3 Then Continue For
                    Dim Found() As Single = JustAngles(Surface.VH)
                    Dim a() As Single = UnitVectorFromDegAngles(Found(0), Found(1))
                    Dim b() As Single = UnitVectorFromDegAngles(Surface.Orientation, Surface.Inclination)
                    If a(0) * b(0) + a(1) * b(1) + a(2) * b(2) < 0 Then
                        Dim Reversed As New clsSGVertexHolder()
                        Reversed.ReportedName = Surface.VH.ReportedName
                        For v As Long = Surface.VH.NumVerts - 1 To 0 Step -1
                            Reversed.AddVertex(Surface.VH(v, 0), Surface.VH(v, 1), Surface.VH(v, 2))
                        Next
                        Surface.VH = Reversed
                    End If
                Next
            Next
        Next
    End Sub

End Module
