' Stand-in for the host's TPD type library: a solar thermal panel (plant component).
Public Class SolarPanel
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property AlphaOne As Double
    Public Property AlphaTwo As Double
    Public Property Capacity As Double
    Public Property DesignPressureDrop As Double
    Public Property EtaZero As Double
    Public Property DesignFlowPerM2 As Double
    Public Property Area As Double
    Public Property Reflectance As Double
    Public Property NoNegativeLoad As Integer
    Public Property UseZoneSurface As Integer
    Public Property Multiplicity As Integer = 1
    Public Property Orientation As New ProfileData
    Public Property Inclination As New ProfileData
End Class
