' Stand-in for the host's TPD type library: MultiBoiler (plant component).
Public Class MultiBoiler
    Inherits TPDComponentBase
    Implements PlantComponent
End Class
