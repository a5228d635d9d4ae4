' Stand-in for the host's TPD type library: the energy centre's calendar (its day types).
Public Class PlantCalendar
    Inherits TPDComponentBase
    Implements IPlantCalendar

    Public Function GetDayTypeCount() As Integer
        Return Children.OfType(Of PlantDayType)().Count()
    End Function

    Public Function GetDayType(index As Integer) As PlantDayType
        Return Children.OfType(Of PlantDayType)().ElementAtOrDefault(index - 1)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddDayType(name As String) As PlantDayType
        Return AddChild(New PlantDayType With {.Name = name})
    End Function

    Private Function IPlantCalendar_GetDayTypeCount() As Integer Implements IPlantCalendar.GetDayTypeCount
        Return Me.GetDayTypeCount()
    End Function

    Private Function IPlantCalendar_GetDayType(index As Integer) As PlantDayType Implements IPlantCalendar.GetDayType
        Return Me.GetDayType(index)
    End Function
End Class
