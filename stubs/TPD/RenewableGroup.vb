' Stand-in for the host's TPD type library: a renewables group (plant component).
Public Class RenewableGroup
    Inherits TPDComponentBase
    Implements PlantComponent
End Class
