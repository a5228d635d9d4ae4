' Stand-in for the host's TBD type library: the rest of zoneSurface as 025 uses it (number, internal area, child surfaces).
Partial Public Class zoneSurface
    <DataMember> Public Property internalArea As Single

    ''' <summary>A new surface of the same zone, element and placing that takes area from this one.</summary>
    Public Function AddChildSurface(childArea As Single) As zoneSurface
        Dim c As zoneSurface = zone.AddSurface()
        c.buildingElement = buildingElement
        c.type = type
        c.inclination = inclination
        c.orientation = orientation
        c.altitude = altitude
        c.area = childArea
        c.internalArea = childArea
        area -= childArea
        Dim n As Integer = 0
        While zone.GetSurface(n) IsNot Nothing
            c.number = Math.Max(c.number, zone.GetSurface(n).number + 1)
            n += 1
        End While
        Return c
    End Function
End Class
