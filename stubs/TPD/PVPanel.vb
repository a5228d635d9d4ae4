' Stand-in for the host's TPD type library: a photovoltaic panel (plant component).
Public Class PVPanel
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property InverterSize As New SizedVariable
    Public Property PanelEfficiency As New ProfileData
    Public Property Orientation As New ProfileData
    Public Property Inclination As New ProfileData
    Public Property Multiplicity As Integer = 1
    Public Property UseZoneSurface As Integer
    Public Property UseSTC As Integer
    Public Property Area As Double
    Public Property Reflectance As Double
    Public Property MinIrradiance As Double
    Public Property PowerTempCoeff As Double
    Public Property OutputAtSTC As Double
    Public Property DeratingFactor As Double
End Class
