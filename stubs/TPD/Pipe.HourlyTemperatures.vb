' Stand-in for the host's TPD type library: a pipe between two plant components.
Partial Public Class Pipe
    ''' <summary>The pipe's hourly temperatures (hours 1 to 8760): its results series 1 where it holds one (SetResultsData), else its flow temperature every hour.</summary>
    Public Function GetTempHourly() As Array
        Dim hours As Single() = Nothing
        Series.TryGetValue(1, hours)
        Dim result = Array.CreateInstance(GetType(Single), New Integer() {8760}, New Integer() {1})
        For h = 1 To 8760
            result.SetValue(If(hours IsNot Nothing AndAlso h <= hours.Length, hours(h - 1), CSng(FlowTemperature)), h)
        Next
        Return result
    End Function
End Class
