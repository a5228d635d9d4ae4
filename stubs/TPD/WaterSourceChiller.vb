' Stand-in for the host's TPD type library: WaterSourceChiller (plant component).
Public Class WaterSourceChiller
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property Duty As New SizedVariable
    Public Property Efficiency As New ProfileData
    Public Property ManufacturerName As String = ""
    Public Property ProductName As String = ""
    Public Property ManufacturerLogo As Integer
End Class
