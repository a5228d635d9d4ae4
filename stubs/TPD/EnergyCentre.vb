' Stand-in for the host's TPD type library: the energy centre (plant rooms and the results sets used).
Public Class EnergyCentre
    Inherits TPDComponentBase
    Implements IEnergyCentre

    Public Function GetPlantRoomCount() As Integer
        Return Children.OfType(Of PlantRoom)().Count()
    End Function

    Public Function GetPlantRoom(index As Integer) As PlantRoom
        Return Children.OfType(Of PlantRoom)().ElementAtOrDefault(index - 1)
    End Function

    ''' <summary>1-based; Nothing past the last set.</summary>
    Public Function GetTSDData(index As Integer) As TSDData Implements IEnergyCentre.GetTSDData
        If index < 1 Then Return Nothing
        Return Children.OfType(Of TSDData)().ElementAtOrDefault(index - 1)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddPlantRoom(name As String) As PlantRoom
        Return AddChild(New PlantRoom With {.Name = name})
    End Function

    Public Function AddTSDData(tsdPath As String, tbdPath As String) As TSDData
        Return AddChild(New TSDData With {.TSDPath = tsdPath, .TBDPath = tbdPath})
    End Function

    Public Property DataStore As New DataStore

    Public Function GetTSDDataCount() As Integer
        Return Children.OfType(Of TSDData)().Count()
    End Function
End Class
