' Stand-in for the host's TPD type library: MultiBoiler (plant component).
Partial Public Class MultiBoiler
    Friend ReadOnly Thresholds As New SortedDictionary(Of Integer, Double)
    Public Property Flags As Integer
    Public Property DesignDeltaT As Double
    Public Property Setpoint As New ProfileData
    Public Property Sequence As tpdBoilerSequence

    Public Sub SetBoilerThreshold(index As Integer, value As Double)
        Thresholds(index) = value
    End Sub
End Class
