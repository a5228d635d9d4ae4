Imports System.ComponentModel
Imports System.Reflection
Imports NPOData

' the jobs share the project folder, the library path and the regulation year (shared members and the user's registry)
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Makes the proposed building (TBD stand-in API), the constructions library (TCD stand-in API) and
''' a project as frmMain makes one; closes any message box a job raises and records its text.</summary>
Friend Module Fixture

    ' Each test works in a folder of its own, as the project the program opens there (FileDetails bases paths on it).
    Friend Function NewDir() As String
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "npo-" & Guid.NewGuid().ToString("N"))).FullName
        FileDetails.ProjectDirectory = dir
        Return dir
    End Function

    Friend Function Worker() As BackgroundWorker
        Return New BackgroundWorker With {.WorkerReportsProgress = True}
    End Function

    Private Function Element(b As TBD.Building, name As String, type As TBD.BuildingElementType) As TBD.buildingElement
        Dim be = b.AddBuildingElement()
        be.name = name
        be.BEType = type
        Return be
    End Function

    ''' <summary>A surface with one room surface whose face has the given points (x, y, z triples).</summary>
    Friend Function Surf(z As TBD.zone, room As TBD.room, be As TBD.buildingElement, incl As Single, orient As Single,
                         area As Single, pts As Single(), Optional parent As TBD.RoomSurface = Nothing) As TBD.zoneSurface
        Dim s = z.AddSurface()
        s.buildingElement = be : s.type = TBD.SurfaceType.stWall
        s.inclination = incl : s.orientation = orient : s.area = area : s.internalArea = area
        Dim n = 0
        While z.GetSurface(n) IsNot Nothing : n += 1 : End While
        s.number = n
        Dim rs = room.AddSurface()
        rs.zoneSurface = s : rs.area = area : rs.parentSurface = parent
        Dim face = rs.CreatePerimeter().CreateFace()
        For i = 0 To pts.Length - 1 Step 3
            face.AddCoordinate(pts(i), pts(i + 1), pts(i + 2))
        Next
        Return s
    End Function

    ''' <summary>proposed.tbd: zone "Office" (10 x 10 m floor) with a south wall of 25 m2 holding a window of
    ''' 25 m2 ("Window-pane"), a roof of 100 m2 and a floor; zone group "Floor 1"; an internal condition with a
    ''' constant lighting gain of 15 W/m2.</summary>
    Friend Function MakeTbd(dir As String, Optional windowArea As Single = 25) As String
        Dim file = Path.Combine(dir, "proposed.tbd")
        Dim doc As New TBD.TBDDocument
        doc.create(file)
        Dim b = doc.Building
        b.GUID = "{B0000000-0000-0000-0000-000000000001}"
        Dim wall = Element(b, "Ext wall", TBD.BuildingElementType.ExternalWall)
        Dim win = Element(b, "Window-pane", TBD.BuildingElementType.Glazing)
        Dim roof = Element(b, "Roof", TBD.BuildingElementType.Roof)
        Dim floor = Element(b, "Floor", TBD.BuildingElementType.SlabOnGrade)
        Dim z = b.AddZone() : z.name = "Office" : z.number = 1 : z.floorArea = 100
        Dim r = z.AddRoom()
        Dim w = Surf(z, r, wall, 90, 180, 25, {0, 0, 0, 10, 0, 0, 10, 0, 5, 0, 0, 5})
        Surf(z, r, win, 90, 180, windowArea, {2, 0, 1, 8, 0, 1, 8, 0, 4, 2, 0, 4}, w.GetRoomSurface(0))
        Surf(z, r, roof, 0, 0, 100, {0, 0, 5, 10, 0, 5, 10, 10, 5, 0, 10, 5})
        Dim fl = Surf(z, r, floor, 180, 0, 100, {0, 0, 0, 0, 10, 0, 10, 10, 0, 10, 0, 0})
        fl.type = TBD.SurfaceType.stSurfaceLoss
        Dim g = b.AddZoneGroup() : g.name = "Floor 1" : g.InsertZone(z)
        Dim ic = b.AddIC(Nothing) : ic.name = "Office IC"
        Dim p = ic.GetInternalGain().GetProfile(9)
        p.type = TBD.ProfileTypes.Constant : p.value = 15 : p.setbackValue = 5
        z.AssignIC(ic, True)
        doc.save() : doc.close()
        Return file
    End Function

    ''' <summary>The library folders SetConstructions searches: Baseline / table / one folder of constructions
    ''' named "CZ4.NR." + suffix, each one layer of the given conductivity.</summary>
    Friend Function MakeTcd(dir As String, table As String, ParamArray suffixes As String()) As String
        Dim file = Path.Combine(dir, "constructions.tcd")
        Dim doc As New TCD.Document
        doc.create(file)
        Dim baseline = doc.constructionRoot.AddChildFolder() : baseline.name = "Baseline"
        Dim tbl = baseline.AddChildFolder() : tbl.name = table
        Dim walls = tbl.AddChildFolder() : walls.name = "All"
        For Each s In suffixes
            Dim c = walls.AddConstruction()
            c.name = "CZ4.NR." & s
            Dim m = c.AddMaterial()
            m.name = "Layer" : m.type = 2 : m.width = 0.1 : m.conductivity = 0.05
            c.materialWidth(1) = 0.1
        Next
        doc.save() : doc.close()
        Return file
    End Function

    ''' <summary>A new project saved at path, made as frmMain's New does.</summary>
    Friend Function NewProject(path As String) As Project
        Dim p As New Project()
        p.myProject = p
        p.SetFullProjectPath(path)
        p.NewProject(path)
        Return p
    End Function

    ''' <summary>Runs job; any window other than the test host's that opens meanwhile (a message box) is closed
    ''' and its text recorded.</summary>
    Friend Function Run(Of T)(job As Func(Of T), messages As List(Of String)) As T
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    ' the message box keeps its text in a field of its own
                    Dim texts = f.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).
                        Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))
                    messages.Add(f.Text & ": " & String.Join(" ", texts))
                    f.Close()
                Next
            End Sub
        timer.Start()
        Try
            Return job()
        Finally
            timer.Stop()
        End Try
    End Function

End Module
