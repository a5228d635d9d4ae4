' Makes the test input: a TBD with one box zone in zone group "Flat A" (4 x 3 x 2.5 m: a ground floor, a flat roof, four
' walls, a 1 x 1 m window in the south wall) and the tool's setup file naming its dwelling,
' storey, living area and element types.
Module BoxDwelling

    ' options: further lines of the setup file's options block (e.g. "PLAN_ASSESSOR_XML = TRUE").
    Function MakeBox(dir As String, ParamArray options As String()) As String
        ' Naming the TBD box.tbd puts box_sapgeomtool.txt and the outputs the tests look for, such
        ' as box.xlsx, beside it.
        Dim path As String = IO.Path.Combine(dir, "box.tbd")
        Dim doc As New TBD.TBDDocument()
        doc.create(path)
        Dim b As TBD.Building = doc.Building
        ' Each element gets its own one-layer construction from NewBE; the wizard test guesses
        ' element types from these type numbers.
        Dim wall = NewBE(b, "Ext Wall", 2), floor = NewBE(b, "Ground Floor", 11), roof = NewBE(b, "Roof", 3), pane = NewBE(b, "Window-pane", 12)
        Dim z As TBD.zone = b.AddZone()
        ' 12 matches the 4 x 3 plan and 30 the 2.5 m height; the tests read both back from the
        ' workbook.
        z.name = "Living" : z.floorArea = 12 : z.volume = 30
        Dim g = b.AddZoneGroup() : g.name = "Flat A" : g.InsertZone(z)
        Dim r As TBD.room = z.AddRoom()
        ' Points are flat x, y, z triples listing each outline's corners in order, so AddSurface
        ' can take the area as the product of the first two edges.
        AddSurface(z, r, floor, TBD.SurfaceType.ltUNDERGROUND_WALL, 0, 180, 0, {0, 0, 0, 4, 0, 0, 4, 3, 0, 0, 3, 0})
        AddSurface(z, r, roof, TBD.SurfaceType.ltEXTERIOR_WALL, 0, 0, 2.5, {0, 0, 2.5, 0, 3, 2.5, 4, 3, 2.5, 4, 0, 2.5})
        ' The south wall's room surface is kept so the window's hole and parent link can be
        ' attached to it.
        Dim south = AddSurface(z, r, wall, TBD.SurfaceType.ltEXTERIOR_WALL, 180, 90, 0, {0, 0, 0, 0, 0, 2.5, 4, 0, 2.5, 4, 0, 0})
        AddSurface(z, r, wall, TBD.SurfaceType.ltEXTERIOR_WALL, 90, 90, 0, {4, 0, 0, 4, 0, 2.5, 4, 3, 2.5, 4, 3, 0})
        AddSurface(z, r, wall, TBD.SurfaceType.ltEXTERIOR_WALL, 0, 90, 0, {4, 3, 0, 4, 3, 2.5, 0, 3, 2.5, 0, 3, 0})
        AddSurface(z, r, wall, TBD.SurfaceType.ltEXTERIOR_WALL, 270, 90, 0, {0, 3, 0, 0, 3, 2.5, 0, 0, 2.5, 0, 0, 0})
        Dim winPts As Single() = {1, 0, 1, 1, 0, 2, 2, 0, 2, 2, 0, 1}
        Dim hole = south.GetPerimeter().AddHole()
        ' Four corners, three values each; the hole matches the pane, a 1 m square between heights
        ' 1 and 2.
        For i = 0 To 3 : hole.AddCoordinate(winPts(3 * i), winPts(3 * i + 1), winPts(3 * i + 2)) : Next
        ' The pane's zone surface has the type the tool takes for a window in an external wall.
        Dim win = AddSurface(z, r, pane, TBD.SurfaceType.ltUNDERGROUND_WALL, 180, 90, 1, winPts)
        win.parentSurface = south
        ' The wall's room surface drops from 10 to 9 m2, net of the 1 m2 pane.
        south.area -= 1
        doc.save()

        Dim s As New Text.StringBuilder
        s.AppendLine("START_SAP_DATA").AppendLine("VERSION = 9.5.7")
        s.AppendLine("START_DWELLING_DATA").AppendLine("DWELLING = Flat 1").AppendLine("ZONEGUID = " & z.GUID).AppendLine("END_DWELLING_DATA")
        s.AppendLine("START_BUILDING_ELEMENT_DATA")
        For Each be In {wall, floor, roof, pane}
            ' The type word is chosen by object identity, one BEGUID/BETYPE/ZERO triple per
            ' element.
            Dim sapType = If(be Is wall, "Wall", If(be Is floor, "Floor", If(be Is roof, "Roof", "Window")))
            s.AppendLine("BEGUID = " & be.GUID).AppendLine("BETYPE = " & sapType).AppendLine("ZERO = False")
        Next
        s.AppendLine("END_BUILDING_ELEMENT_DATA")
        s.AppendLine("START_STOREY_DATA").AppendLine("STOREY = Ground").AppendLine("ZONEGUID = " & z.GUID).AppendLine("END_STOREY_DATA")
        s.AppendLine("START_LIVING_AREA_DATA").AppendLine("ZONEGUID = " & z.GUID).AppendLine("END_LIVING_AREA_DATA")
        s.AppendLine("START_OPTIONS_DATA").AppendLine("SUMMARISE_BRIDGES = FALSE")
        For Each o In options : s.AppendLine(o) : Next
        s.AppendLine("END_OPTIONS_DATA").AppendLine("END_SAP_DATA")
        ' Written with Text.Encoding.Default, the same encoding the storey test uses when it
        ' rewrites the file.
        IO.File.WriteAllText(IO.Path.Combine(dir, "box_sapgeomtool.txt"), s.ToString(), Text.Encoding.Default)
        Return path
    End Function

    Private Function NewBE(b As TBD.Building, name As String, beType As Integer) As TBD.buildingElement
        Dim be = b.AddBuildingElement()
        be.name = name : be.BEType = beType
        Dim c = b.AddConstruction(Nothing)
        c.name = name & " construction"
        Dim m = c.AddMaterial()
        m.conductivity = 0.5F : m.density = 1000 : m.specificHeat = 1000
        ' The construction has one material, at index 1, so this width is the whole
        ' construction's.
        c.materialWidth(1) = 0.1F
        be.AssignConstruction(c)
        Return be
    End Function

    Private Function AddSurface(z As TBD.zone, r As TBD.room, be As TBD.buildingElement, type As TBD.SurfaceType,
                                orient As Single, incl As Single, altitude As Single, pts As Single()) As TBD.RoomSurface
        Dim zs = z.AddSurface()
        zs.buildingElement = be : zs.type = type : zs.orientation = orient : zs.inclination = incl : zs.altitude = altitude
        Dim rs = r.AddSurface()
        rs.zoneSurface = zs
        rs.CreatePerimeter()
        rs.GetPerimeter().CreateFace()
        ' pts.Length \ 3 vertices: a 12-value array gives four.
        For i = 0 To pts.Length \ 3 - 1
            rs.GetPerimeter().GetFace().AddCoordinate(pts(3 * i), pts(3 * i + 1), pts(3 * i + 2))
        Next
        ' Corner 0 to 1 and corner 1 to 2: for the south wall (0,0,0)-(0,0,2.5)-(4,0,2.5) that
        ' gives 2.5 x 4 = 10; this equals the area only for rectangles, which every surface here
        ' is.
        Dim e1 = Hypot3(pts, 0, 1), e2 = Hypot3(pts, 1, 2)
        rs.area = e1 * e2 : zs.area = rs.area
        Return rs
    End Function

    Private Function Hypot3(p As Single(), i As Integer, j As Integer) As Single
        ' Straight-line distance between vertices i and j of the flat array.
        Return CSng(Math.Sqrt((p(3 * i) - p(3 * j)) ^ 2 + (p(3 * i + 1) - p(3 * j + 1)) ^ 2 + (p(3 * i + 2) - p(3 * j + 2)) ^ 2))
    End Function
End Module
