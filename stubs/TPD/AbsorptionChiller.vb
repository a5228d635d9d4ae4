' Stand-in for the host's TPD type library: an absorption chiller (plant component).
Public Class AbsorptionChiller
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property Duty As New SizedVariable
    Public Property Efficiency As New ProfileData
    Public Property Setpoint As New ProfileData
    Public Property MinOutTempSource As New ProfileData
    Public Property DesignPressureDrop1 As Double
    Public Property DesignPressureDrop2 As Double
End Class
