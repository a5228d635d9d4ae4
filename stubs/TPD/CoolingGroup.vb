' Stand-in for the host's TPD type library: CoolingGroup (plant component).
Public Class CoolingGroup
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property DesignPressureDrop As Double
    Public Property DesignDeltaT As Double
End Class
