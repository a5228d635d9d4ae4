''' <summary>
''' A zone of a LEED calculation: the sampled days are calculated at the first and last hour only, and the
''' results written back are the sampled point values as lux (ratio to ground lux times the ground lux).
''' </summary>
Public Class LeedCBDMZone
    Inherits CBDMZone

    Public Property InterpolatedPointResults As New Dictionary(Of DayHour, Double())

    Public Sub New(ByVal SampleDays() As Integer)
        MyBase.New(SampleDays)
    End Sub

    Public Overrides Sub InterpolateValues()
        InterpolatedPointResults.Clear()
        For Each slot In SamplePointResults
            If slot.Value IsNot Nothing AndAlso slot.Value.Length > 0 Then
                InterpolatedPointResults.Add(slot.Key, slot.Value.Select(Function(v) v * GroundLux).ToArray())
            End If
        Next
    End Sub
End Class
