' Stand-in for the host's TAS3D 3D model library: the rest of T3DDocument as 011 uses it: the openings of the
' zones by reference ("zone.surface.opening", 1-based), their geometry, a plain vertical sky component per opening
' and a plain sun path for sunlit hours (no physics), and the zone tags and flags kept with the model.
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Partial Public Class T3DDocument

    ''' <summary>Every opening of every zone, by reference.</summary>
    Public Function GetWindowRefs() As String()
        Dim refs As New List(Of String)
        For z = 0 To buildingField.Zones.Count - 1
            Dim faces = buildingField.Zones(z).Faces
            For f = 0 To faces.Count - 1
                For o = 0 To faces(f).Openings.Count - 1
                    refs.Add((z + 1) & "." & (f + 1) & "." & (o + 1))
                Next
            Next
        Next
        Return refs.ToArray()
    End Function

    Private Function OpeningOf(windowRef As String, ByRef zone As Zone, ByRef face As Face) As KeyValuePair(Of window, List(Of Double()))
        Dim ix = windowRef.Split("."c).Select(Function(s) CInt(s) - 1).ToArray()
        zone = buildingField.Zones(ix(0))
        face = zone.Faces(ix(1))
        Return face.Openings(ix(2))
    End Function

    ''' <summary>The opening's zone, window type, area (m2), orientation (degrees clockwise from north of its outward
    ''' normal) and first four corners as a (4, 3) array of x, y, z.</summary>
    Public Function GetWindowData(windowRef As String, <Out> ByRef zone As Zone, <Out> ByRef win As window, <Out> ByRef area As Double, <Out> ByRef orientation As Double, <Out> ByRef vertices As Object) As Boolean
        Dim face As Face = Nothing
        Dim o = OpeningOf(windowRef, zone, face)
        win = o.Key
        Dim n = Normal(o.Value)
        If face.Reversed Then n = n.Select(Function(c) -c).ToArray()
        area = Math.Sqrt(n(0) * n(0) + n(1) * n(1) + n(2) * n(2)) / 2
        orientation = (Math.Atan2(n(0), n(1)) * 180 / Math.PI + 360) Mod 360
        Dim v(3, 2) As Double
        For i = 0 To Math.Min(3, o.Value.Count - 1)
            For j = 0 To 2
                v(i, j) = o.Value(i)(j)
            Next
        Next
        vertices = v
        Return True
    End Function

    ' Newell's normal; its length is twice the polygon's area.
    Private Shared Function Normal(pts As List(Of Double())) As Double()
        Dim n(2) As Double
        For i = 0 To pts.Count - 1
            Dim p = pts(i), q = pts((i + 1) Mod pts.Count)
            n(0) += (p(1) - q(1)) * (p(2) + q(2))
            n(1) += (p(2) - q(2)) * (p(0) + q(0))
            n(2) += (p(0) - q(0)) * (p(1) + q(1))
        Next
        Return n
    End Function

    ''' <summary>Plain vertical sky component (%) of the opening: that of an unobstructed vertical window.</summary>
    Public Function DaylightWindowVSC(windowRef As String) As Double
        Return 39.6
    End Function

    ''' <summary>Plain sun path: the sun is up from 6 to 18 h, due south at noon, moving 15 degrees an hour; the
    ''' opening is sunlit when it faces within 90 degrees of it.</summary>
    Public Function DaylightWindowSunlit(windowRef As String, day As Integer, hour As Integer) As Boolean
        If hour <= 6 OrElse hour >= 18 Then Return False
        Dim z As Zone = Nothing, area As Double, orientation As Double, w As window = Nothing, v As Object = Nothing
        GetWindowData(windowRef, z, w, area, orientation, v)
        Dim sunAzimuth = 180 + 15 * (hour - 12)
        Dim d = Math.Abs(((orientation - sunAzimuth) Mod 360 + 540) Mod 360 - 180)
        Return d < 90
    End Function

    Friend Sub SaveZoneTagsAndWindowFlags(x As XElement)
        Dim zoneXml = x.Elements("Zone").ToList()
        For i = 0 To buildingField.Zones.Count - 1
            Dim z = buildingField.Zones(i)
            zoneXml(i).Add(New XAttribute("external", z.external))
            For Each t In z.Tags
                zoneXml(i).Add(New XElement("Tag", t))
            Next
        Next
        Dim winXml = x.Elements("Window").ToList()
        For i = 0 To buildingField.Windows.Count - 1
            winXml(i).Add(New XAttribute("transparent", buildingField.Windows(i).transparent), New XAttribute("positionType", buildingField.Windows(i).positionType))
        Next
    End Sub

    Friend Sub LoadZoneTagsAndWindowFlags(x As XElement, b As Building)
        Dim zoneXml = x.Elements("Zone").ToList()
        For i = 0 To zoneXml.Count - 1
            If zoneXml(i).Attribute("external") IsNot Nothing Then b.Zones(i).external = CBool(zoneXml(i).Attribute("external"))
            For Each t In zoneXml(i).Elements("Tag")
                b.Zones(i).Tags.Add(t.Value)
            Next
        Next
        Dim winXml = x.Elements("Window").ToList()
        For i = 0 To winXml.Count - 1
            If winXml(i).Attribute("transparent") IsNot Nothing Then
                b.Windows(i).transparent = CBool(winXml(i).Attribute("transparent"))
                b.Windows(i).positionType = CInt(winXml(i).Attribute("positionType"))
            End If
        Next
    End Sub
End Class
