' Stand-in for the host's TPD type library: the building zone (by its TBD zone guid) that a system zone serves.
Partial Public Class ZoneLoad
    Implements IZoneLoad

    ' the stand-in's own: 1 in the hours (hour 1 first) in which the zone is occupied, as read from its building on import
    Friend Const OccupiedHoursSeries As Integer = -1

    Public Property FloorArea As Double
    Public Property Volume As Double

    Public Function GetSurfaceCount() As Integer
        Return Children.OfType(Of SurfaceLoad)().Count()
    End Function

    Public Function GetSurface(index As Integer) As SurfaceLoad
        Return Children.OfType(Of SurfaceLoad)().ElementAtOrDefault(index - 1)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddSurface(surfaceNumber As Integer, area As Double) As SurfaceLoad
        Return AddChild(New SurfaceLoad With {.SurfaceNumber = surfaceNumber, .Area = area})
    End Function

    Private ReadOnly Property IZoneLoad_FloorArea As Double Implements IZoneLoad.FloorArea
        Get
            Return Me.FloorArea
        End Get
    End Property
End Class
