' Stand-in for the host's TPD type library: a set of chillers (plant component).
Public Class MultiChiller
    Inherits TPDComponentBase
    Implements PlantComponent

    Friend ReadOnly Efficiencies As New SortedDictionary(Of Integer, ProfileData)
    Friend ReadOnly Percentages As New SortedDictionary(Of Integer, Double)
    Friend ReadOnly Thresholds As New SortedDictionary(Of Integer, Double)
    Public Property Duty As New SizedVariable
    Public Property Sequence As tpdBoilerSequence
    Public Property DesignDeltaT As Double
    Public Property DesignPressureDrop As Double
    Public Property Setpoint As New ProfileData
    Public Property Multiplicity As Integer = 1

    ''' <summary>The efficiency of chiller index (1-based), made on first use.</summary>
    Public Function GetChillerEfficiency(index As Integer) As ProfileData
        If Not Efficiencies.ContainsKey(index) Then Efficiencies(index) = New ProfileData
        Return Efficiencies(index)
    End Function

    Public Sub SetChillerPercentage(index As Integer, value As Double)
        Percentages(index) = value
    End Sub

    Public Sub SetChillerThreshold(index As Integer, value As Double)
        Thresholds(index) = value
    End Sub
End Class
