' Stand-in for the host's TPD type library: BoilerPlant (plant component).
Public Class BoilerPlant
    Inherits TPDComponentBase
    Implements PlantComponent
End Class
