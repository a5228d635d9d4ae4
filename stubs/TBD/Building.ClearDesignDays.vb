' Stand-in for the host's TBD type library: removing the building's heating and cooling design days.
Partial Public Class Building
    Public Sub ClearDesignDays()
        coolingDesignDaysField = Nothing
        heatingDesignDaysField = Nothing
    End Sub
End Class
