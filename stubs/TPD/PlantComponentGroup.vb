' Stand-in for the host's TPD type library: PlantComponentGroup (plant component).
Public Class PlantComponentGroup
    Inherits TPDComponentBase
    Implements PlantComponent
End Class
