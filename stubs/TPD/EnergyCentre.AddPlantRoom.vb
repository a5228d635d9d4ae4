' Stand-in for the host's TPD type library: the energy centre (plant rooms and the results sets used).
Partial Public Class EnergyCentre
    ''' <summary>Adds a new plant room; the caller names it.</summary>
    Public Function AddPlantRoom() As PlantRoom
        Return AddPlantRoom("Plant Room")
    End Function
End Class
