' Stand-in for the host's TBD type library: the annual (non-hourly) parameters of a weather year.
Partial Public Class WeatherYear
    Private AnnualParameters As Dictionary(Of ITBDCreateUserTypes.eIWeatherYearAnnual, Object)

    ''' <summary>Takes the annual parameter WID as given.</summary>
    Public Sub SetAnnualParameter(values As Object, WID As ITBDCreateUserTypes.eIWeatherYearAnnual)
        If AnnualParameters Is Nothing Then AnnualParameters = New Dictionary(Of ITBDCreateUserTypes.eIWeatherYearAnnual, Object)
        AnnualParameters(WID) = values
    End Sub

    Public Function GetAnnualParameter(WID As ITBDCreateUserTypes.eIWeatherYearAnnual) As Object
        Dim value As Object = Nothing
        If AnnualParameters IsNot Nothing Then AnnualParameters.TryGetValue(WID, value)
        Return value
    End Function

    ''' <summary>The hourly series numbered WID, for callers counting in Long.</summary>
    Public Sub SetAnnualParameter(values As Object, WID As Long)
        SetAnnualParameter(values, CInt(WID))
    End Sub
End Class
