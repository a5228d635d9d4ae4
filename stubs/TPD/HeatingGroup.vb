' Stand-in for the host's TPD type library: HeatingGroup (plant component).
Public Class HeatingGroup
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property DesignPressureDrop As Double
    Public Property DesignDeltaT As Double
End Class
