' Stand-in for the host's TPD type library: HeatingGroup (plant component).
Public Class HeatingGroup
    Inherits TPDComponentBase
    Implements PlantComponent
End Class
