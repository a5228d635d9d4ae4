' Stand-in for the host's TPD type library: BoilerPlant (plant component).
Public Class BoilerPlant
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property Duty As New SizedVariable
    Public Property Efficiency As New ProfileData
    Public Property DesignPressureDrop As Double
    Public Property ManufacturerName As String = ""
    Public Property ProductName As String = ""
    Public Property ManufacturerLogo As Integer
End Class
