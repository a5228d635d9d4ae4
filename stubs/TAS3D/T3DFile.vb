' Stand-in for the host's TAS3D 3D model library: reads and writes a model's plain XML file.
Imports System.Globalization
Imports System.Linq
Imports System.Xml.Linq

''' <summary>
''' Writes a model to XML under a T3D root and reads it back. Save writes elements, windows and zone
''' sets, then zones with their surfaces and openings, each link stored as its 0-based list index
''' (IndexOf gives -1 when absent) and each point as "x y z" in invariant round-trip form, joined by
''' ";". Load reads that order back, passing each index plus one to the building's getters, and
''' creates every zone before any surface so a surface can link a later zone.
''' </summary>
Friend Module T3DFile

    Private ReadOnly C As CultureInfo = CultureInfo.InvariantCulture

    Private Function Pts(points As List(Of Double())) As String
        Return String.Join(";", points.Select(Function(p) String.Join(" ", p.Select(Function(v) v.ToString("R", C)))))
    End Function

    Private Function ReadPts(s As String) As List(Of Double())
        Return s.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries).
            Select(Function(p) p.Split(" "c).Select(Function(v) Double.Parse(v, C)).ToArray()).ToList()
    End Function

    Sub Save(path As String, doc As T3DDocument)
        Dim b = doc.Building
        Dim x As New XElement("T3D", New XAttribute("GUID", b.GUID), New XAttribute("name", b.name),
                              New XAttribute("useBEWidths", doc.UseBEWidths))
        For Each e In b.Elements
            x.Add(New XElement("Element", New XAttribute("name", e.name), New XAttribute("description", e.description),
                New XAttribute("colour", e.colour), New XAttribute("width", e.width.ToString("R", C)),
                New XAttribute("BEType", e.BEType), New XAttribute("ground", e.ground), New XAttribute("ghost", e.ghost)))
        Next
        For Each w In b.Windows
            x.Add(New XElement("Window", New XAttribute("name", w.name), New XAttribute("openingType", w.openingType),
                New XAttribute("colour", w.colour), New XAttribute("height", w.height.ToString("R", C)),
                New XAttribute("width", w.width.ToString("R", C)), New XAttribute("level", w.level.ToString("R", C)),
                New XAttribute("frameWidth", w.frameWidth.ToString("R", C))))
        Next
        For Each zs In b.ZoneSets
            x.Add(New XElement("ZoneSet", New XAttribute("name", zs.name), New XAttribute("description", zs.description)))
        Next
        For Each z In b.Zones
            Dim ze As New XElement("Zone", New XAttribute("name", z.name), New XAttribute("description", z.description),
                New XAttribute("colour", z.colour), New XAttribute("zoneSet", b.ZoneSets.IndexOf(z.zoneSet)))
            For Each f In z.Faces
                Dim fe As New XElement("Surface", New XAttribute("element", b.Elements.IndexOf(f.Element)),
                    New XAttribute("otherZone", b.Zones.IndexOf(f.OtherZone)), New XAttribute("adiabatic", f.Adiabatic),
                    New XAttribute("reversed", f.Reversed), New XAttribute("points", Pts(f.Points)))
                For Each o In f.Openings
                    fe.Add(New XElement("Opening", New XAttribute("window", b.Windows.IndexOf(o.Key)), New XAttribute("points", Pts(o.Value))))
                Next
                ze.Add(fe)
            Next
            x.Add(ze)
        Next
        doc.SaveExtras(x) : doc.SaveZoneTagsAndWindowFlags(x)
        x.Save(path)
    End Sub

    Function Load(path As String, doc As T3DDocument) As Building
        Dim x = XElement.Load(path)
        If x.Name <> "T3D" Then Return Nothing
        Dim b As New Building With {.GUID = CStr(x.Attribute("GUID")), .name = CStr(x.Attribute("name"))}
        doc.UseBEWidths = CBool(x.Attribute("useBEWidths"))
        For Each e In x.Elements("Element")
            Dim el = b.AddElement(CStr(e.Attribute("name")), CUInt(e.Attribute("colour")), Double.Parse(CStr(e.Attribute("width")), C))
            el.description = CStr(e.Attribute("description"))
            el.BEType = CInt(e.Attribute("BEType"))
            el.ground = CBool(e.Attribute("ground"))
            el.ghost = CBool(e.Attribute("ghost"))
        Next
        For Each e In x.Elements("Window")
            Dim w = b.AddWindow(CStr(e.Attribute("name")), CInt(e.Attribute("openingType")), CUInt(e.Attribute("colour")),
                Double.Parse(CStr(e.Attribute("height")), C), Double.Parse(CStr(e.Attribute("width")), C), Double.Parse(CStr(e.Attribute("level")), C))
            w.frameWidth = Double.Parse(CStr(e.Attribute("frameWidth")), C)
        Next
        For Each e In x.Elements("ZoneSet")
            b.AddZoneSet(CStr(e.Attribute("name")), CStr(e.Attribute("description")), 0)
        Next
        Dim zoneXml = x.Elements("Zone").ToList()
        For Each e In zoneXml
            Dim z As New Zone With {.building = b, .name = CStr(e.Attribute("name")), .description = CStr(e.Attribute("description")),
                .colour = CUInt(e.Attribute("colour")), .zoneSet = b.GetZoneSet(CInt(e.Attribute("zoneSet")) + 1)}
            b.Zones.Add(z)
            If z.zoneSet IsNot Nothing Then z.zoneSet.Zones.Add(z)
        Next
        For i = 0 To zoneXml.Count - 1
            For Each fe In zoneXml(i).Elements("Surface")
                Dim f As New Face With {.Element = b.GetElement(CInt(fe.Attribute("element")) + 1),
                    .OtherZone = b.GetZone(CInt(fe.Attribute("otherZone")) + 1), .Adiabatic = CBool(fe.Attribute("adiabatic")),
                    .Reversed = CBool(fe.Attribute("reversed")), .Points = ReadPts(CStr(fe.Attribute("points")))}
                For Each o In fe.Elements("Opening")
                    f.Openings.Add(New KeyValuePair(Of window, List(Of Double()))(b.GetWindow(CInt(o.Attribute("window")) + 1), ReadPts(CStr(o.Attribute("points")))))
                Next
                b.Zones(i).Faces.Add(f)
            Next
        Next
        doc.LoadExtras(x, b) : doc.LoadZoneTagsAndWindowFlags(x, b)
        Return b
    End Function

End Module
