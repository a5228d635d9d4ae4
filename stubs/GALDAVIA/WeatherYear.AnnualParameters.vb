' Stand-in for the host's GALDAVIA weather library: the annual (non-hourly) parameters of a weather year.
Partial Public Class WeatherYear
    Public Enum annualPars
        Lum
        [Long]
        Lat
        daysOfYear
        monthsOfYear
        daysOfMonth
        WindOrientations
    End Enum

    Friend ReadOnly AnnualParameters As New Dictionary(Of annualPars, Object)

    ''' <summary>The annual parameter WID; Nothing where the year holds none.</summary>
    Public Function GetAnnualParameter(WID As annualPars) As Object
        Dim value As Object = Nothing
        AnnualParameters.TryGetValue(WID, value)
        Return value
    End Function

    ''' <summary>The hourly series numbered WID, for callers counting in Long.</summary>
    Public Function GetAnnualParameter(WID As Long) As Object
        Return GetAnnualParameter(CInt(WID))
    End Function
End Class
