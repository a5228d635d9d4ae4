' Stand-in for the host's TPD type library: MultiBoiler (plant component).
Public Class MultiBoiler
    Inherits TPDComponentBase
    Implements PlantComponent

    Public Property Duty As New SizedVariable
    Public Property DesignPressureDrop As Double
    Public Property Multiplicity As Integer
    Public Property ManufacturerName As String = ""
    Public Property ProductName As String = ""
    Public Property ManufacturerLogo As Integer

    Private ReadOnly _efficiencies As New Dictionary(Of Integer, ProfileData)
    Private ReadOnly _percentages As New Dictionary(Of Integer, Double)

    Public Function GetBoilerEfficiency(index As Integer) As ProfileData
        If Not _efficiencies.ContainsKey(index) Then _efficiencies(index) = New ProfileData
        Return _efficiencies(index)
    End Function

    Public Sub SetBoilerPercentage(index As Integer, percentage As Double)
        _percentages(index) = percentage
    End Sub

    Public Function GetBoilerPercentage(index As Integer) As Double
        Dim v As Double
        _percentages.TryGetValue(index, v)
        Return v
    End Function
End Class
