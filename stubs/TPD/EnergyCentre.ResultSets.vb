' Stand-in for the host's TPD type library: the energy centre's results sets and consumptions.
Partial Public Class EnergyCentre

    ''' <summary>The consumptions summed over the period: the annual set holds one value per item, any other period the hourly values.
    ''' The further arguments choose nothing here.</summary>
    Public Function GetResultSet(period As tpdResultsPeriod, Optional arg1 As Integer = 0, Optional arg2 As Integer = 0, Optional arg3 As Integer = 0, Optional arg4 As Object = Nothing) As WrResultSet
        Dim rs As New WrResultSet
        For Each c In Children.OfType(Of ResultCategory)()
            Dim hours As Single() = Nothing
            If Not c.Series.TryGetValue(1, hours) Then hours = New Single() {}
            Dim values = If(period = tpdResultsPeriod.tpdResultsPeriodAnnual, New Double() {hours.Sum(Function(h) CDbl(h))}, hours.Select(Function(h) CDbl(h)).ToArray())
            rs.Consumption.Add(New WrResultItem With {.CategoryType = c.CategoryType, .Category = c.Name, .Values = values})
        Next
        Return rs
    End Function

    ' ---- stand-in's own API ----
    ''' <summary>Adds a consumption; its hourly results go in series 1 (SetResultsData).</summary>
    Public Function AddResultCategory(categoryType As tpdResultCategory, name As String) As ResultCategory
        Return AddChild(New ResultCategory With {.CategoryType = categoryType, .Name = name})
    End Function
End Class
