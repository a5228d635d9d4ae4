' Stand-in for the host's TPD type library: WaterSourceChiller (plant component).
Public Class WaterSourceChiller
    Inherits TPDComponentBase
    Implements PlantComponent
End Class
