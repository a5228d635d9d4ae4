' Stand-in for the host's TPD type library: a plant room (plant components, pipes and air-side systems).
Partial Public Class PlantRoom
    ''' <summary>Adds a new air-side system; the caller names it.</summary>
    Public Function AddSystem() As System
        Return AddSystem("System")
    End Function

    ''' <summary>Adds a new controller to the plant room.</summary>
    Public Function AddController() As Controller
        Return AddChild(New PlantController)
    End Function
End Class
