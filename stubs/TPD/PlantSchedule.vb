' Stand-in for the host's TPD type library: a plant schedule of the energy centre.
Public Class PlantSchedule
    Public Property Name As String = ""
End Class
