' Stand-in for the host's TPD type library: a plant schedule of the energy centre.
Public Class PlantSchedule
    Inherits TPDComponentBase
End Class
