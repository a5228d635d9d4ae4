' Stand-in for the host's TPD type library: a fuel group (plant component).
Public Class FuelGroup
    Inherits TPDComponentBase
    Implements PlantComponent
End Class
