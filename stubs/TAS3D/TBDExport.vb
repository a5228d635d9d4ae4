' Stand-in for the host's TAS3D 3D model library: the export of a model into a TBD file, through the TBD stand-in (late bound).
Imports System.IO
Imports System.Linq

Friend Module TBDExport

    ' Building element types written for window types (pane and frame).
    Private Const GlazingBEType As Integer = 12
    Private Const FrameBEType As Integer = 15

    Function Write(doc As T3DDocument, tbdPath As String) As Boolean
        Dim model = doc.Building
        Dim tbdType = Type.GetType("TBD.TBDDocument, TBD", True)
        Dim tbd As Object = Activator.CreateInstance(tbdType)
        If File.Exists(tbdPath) Then
            If Not tbd.open(tbdPath) Then Return False
        Else
            tbd.create(tbdPath)
        End If
        Dim b As Object = tbd.Building
        b.GUID = model.GUID
        b.path3DFile = doc.FilePath

        Dim bes As New Dictionary(Of Element, Object)
        For Each el In model.Elements
            Dim be As Object = If(b.GetBuildingElementByName(el.name), b.AddBuildingElement())
            be.name = el.name
            be.colour = el.colour
            be.BEType = el.BEType
            be.ghost = el.ghost
            bes(el) = be
        Next
        Dim panes As New Dictionary(Of window, Object)
        Dim frames As New Dictionary(Of window, Object)
        For Each w In model.Windows
            Dim pane As Object = If(b.GetBuildingElementByName(w.name & "-pane"), b.AddBuildingElement())
            pane.name = w.name & "-pane"
            pane.colour = w.colour
            pane.BEType = GlazingBEType
            panes(w) = pane
            Dim frame As Object = If(b.GetBuildingElementByName(w.name & "-frame"), b.AddBuildingElement())
            frame.name = w.name & "-frame"
            frame.colour = w.colour
            frame.BEType = FrameBEType
            frames(w) = frame
        Next

        Dim zones As New Dictionary(Of Zone, Object)
        For Each z In model.Zones
            Dim tz As Object = b.FindZoneNoCreate(z.GUID)
            If tz Is Nothing Then tz = b.AddZone() Else tz.ClearGeometry()
            tz.GUID = z.GUID
            tz.name = z.name
            tz.colour = z.colour
            tz.floorArea = z.floorArea
            tz.volume = Volume(z)
            Dim room As Object = tz.AddRoom()
            room.name = z.name
            room.floorArea = tz.floorArea
            room.volume = tz.volume
            zones(z) = tz
        Next

        For Each z In model.Zones
            For Each f In z.Faces
                Dim be As Object = If(f.Element Is Nothing, Nothing, bes(f.Element))
                Dim type = If(f.OtherZone IsNot Nothing, 3, If(f.Adiabatic, 4, If(f.Element IsNot Nothing AndAlso f.Element.ground, 1, 0)))
                Dim ez = AddSurface(zones(z), be, type, f.Points, f.Openings.ConvertAll(Function(o) o.Value))
                ' each opening as its frame (the opening less the pane, when the window type has a frame width) and its pane,
                ' both hung on the wall's room surface, the frame just before its pane
                For Each o In f.Openings
                    Dim pane = Inset(o.Value, o.Key.frameWidth)
                    If o.Key.frameWidth > 0 Then AddSurface(zones(z), frames(o.Key), type, o.Value, New List(Of List(Of Double())) From {pane}, ez)
                    AddSurface(zones(z), panes(o.Key), type, pane, New List(Of List(Of Double())), ez)
                Next
                If f.OtherZone IsNot Nothing Then
                    Dim back As New List(Of Double())(f.Points)
                    back.Reverse()
                    Dim exz = AddSurface(zones(f.OtherZone), be, 3, back, New List(Of List(Of Double())))
                    exz.reversed = True
                    exz.linkSurface = ez
                    ez.linkSurface = exz
                End If
            Next
        Next

        Dim saved As Boolean = tbd.save()
        tbd.close()
        Return saved
    End Function

    ''' <summary>The volume the zone's faces close (its own and the other sides of internal surfaces facing it, those turned
    ''' round): the size of the sum over their triangles of the signed plan area times the depth below the zone's top. Walls
    ''' add nothing and a flat roof at the top nothing, so a zone the input leaves without them still takes its floor up to its top.</summary>
    Private Function Volume(z As Zone) As Single
        Dim faces = z.BoundingFaces()
        Dim all = faces.SelectMany(Function(f) f.Points).ToList()
        If all.Count = 0 Then Return 0
        Dim top = all.Max(Function(p) p(2))
        Dim v As Double = 0
        For Each f In faces
            Dim p0 = f.Points(0)
            For i = 1 To f.Points.Count - 2
                Dim a = f.Points(i), b = f.Points(i + 1)
                Dim plan = ((a(0) - p0(0)) * (b(1) - p0(1)) - (a(1) - p0(1)) * (b(0) - p0(0))) / 2
                v += If(f.OtherZone Is z, -1, 1) * plan * (top - (p0(2) + a(2) + b(2)) / 3)
            Next
        Next
        Return CSng(Math.Abs(v))
    End Function

    ''' <summary>A polygon's normal, twice its area long (Newell's method; the corners run anticlockwise seen from the side it points to).</summary>
    Friend Function Newell(points As List(Of Double())) As Double()
        Dim n = {0.0, 0.0, 0.0}
        For i = 0 To points.Count - 1
            Dim p = points(i), q = points((i + 1) Mod points.Count)
            n(0) += (p(1) - q(1)) * (p(2) + q(2))
            n(1) += (p(2) - q(2)) * (p(0) + q(0))
            n(2) += (p(0) - q(0)) * (p(1) + q(1))
        Next
        Return n
    End Function

    ''' <summary>The polygon moved in by w from each edge, within its plane (the pane of an opening whose frame is w wide).</summary>
    Private Function Inset(points As List(Of Double()), w As Double) As List(Of Double())
        If w <= 0 Then Return points
        Dim n = Newell(points)
        Dim inward = Function(a As Double(), b As Double()) As Double()
                         ' the unit vector in the plane, square to edge a-b, towards the inside
                         Dim d = {b(0) - a(0), b(1) - a(1), b(2) - a(2)}
                         Dim v = {n(1) * d(2) - n(2) * d(1), n(2) * d(0) - n(0) * d(2), n(0) * d(1) - n(1) * d(0)}
                         Dim l = Math.Sqrt(v(0) * v(0) + v(1) * v(1) + v(2) * v(2))
                         Return {v(0) / l, v(1) / l, v(2) / l}
                     End Function
        Dim res As New List(Of Double())
        For i = 0 To points.Count - 1
            Dim p = points(i)
            Dim u1 = inward(points((i + points.Count - 1) Mod points.Count), p), u2 = inward(p, points((i + 1) Mod points.Count))
            Dim k = w / (1 + u1(0) * u2(0) + u1(1) * u2(1) + u1(2) * u2(2))
            res.Add({p(0) + k * (u1(0) + u2(0)), p(1) + k * (u1(1) + u2(1)), p(2) + k * (u1(2) + u2(2))})
        Next
        Return res
    End Function

    ''' <summary>A zone surface (its area less its holes') with its room surface, whose perimeter face has the points and one hole per opening, each stored in reverse order as the parts' own TBD writers store them; parent:
    ''' the zone surface whose room surface the new one hangs on.</summary>
    Private Function AddSurface(tz As Object, be As Object, type As Integer, points As List(Of Double()), holes As List(Of List(Of Double())), Optional parent As Object = Nothing) As Object
        Dim ez As Object = tz.AddSurface()
        If be IsNot Nothing Then ez.buildingElement = be
        Dim n = Newell(points)
        Dim nx = n(0), ny = n(1), nz = n(2)
        Dim zmin = points.Min(Function(p) p(2)), zmax = points.Max(Function(p) p(2))
        Dim len = Math.Sqrt(nx * nx + ny * ny + nz * nz)
        ez.area = len / 2 - holes.Sum(Function(h) Newell(h).Sum(Function(c) c * c) ^ 0.5 / 2)
        ez.altitude = (zmin + zmax) / 2
        ez.altitudeRange = zmax - zmin
        If len > 0 Then
            ez.inclination = Math.Acos(Math.Max(-1, Math.Min(1, nz / len))) * 180 / Math.PI
            ez.orientation = (Math.Atan2(nx, ny) * 180 / Math.PI + 360) Mod 360
        End If
        ez.type = type

        Dim rs As Object = tz.GetRoom(0).AddSurface()
        rs.area = ez.area
        rs.zoneSurface = ez
        If parent IsNot Nothing Then rs.parentSurface = parent.GetRoomSurface(0)
        rs.CreatePerimeter()
        rs.GetPerimeter.CreateFace()
        For Each p In Enumerable.Reverse(points)
            rs.GetPerimeter.GetFace.AddCoordinate(p(0), p(1), p(2))
        Next
        For h = 0 To holes.Count - 1
            rs.GetPerimeter.AddHole()
            For Each p In Enumerable.Reverse(holes(h))
                rs.GetPerimeter.GetHole(h).AddCoordinate(p(0), p(1), p(2))
            Next
        Next
        Return ez
    End Function

End Module
