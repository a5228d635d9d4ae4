' Stand-in for the host's TPD type library: CoolingGroup (plant component).
Public Class CoolingGroup
    Inherits TPDComponentBase
    Implements PlantComponent
End Class
