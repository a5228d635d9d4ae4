' Stand-in for the host's TBD type library: the building's design days and general details (for 039).
Partial Public Class Building
    <DataMember> Private generalDetailsField As GeneralDetails
    <DataMember> Private coolingDesignDaysField As List(Of CoolingDesignDay)
    <DataMember> Private heatingDesignDaysField As List(Of HeatingDesignDay)

    Public Function GetGeneralDetails() As GeneralDetails
        If generalDetailsField Is Nothing Then generalDetailsField = New GeneralDetails()
        Return generalDetailsField
    End Function

    Public Function AddCoolingDesignDay() As CoolingDesignDay
        If coolingDesignDaysField Is Nothing Then coolingDesignDaysField = New List(Of CoolingDesignDay)
        Dim dd As New CoolingDesignDay()
        coolingDesignDaysField.Add(dd)
        Return dd
    End Function

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetCoolingDesignDay(index As Integer) As CoolingDesignDay
        If coolingDesignDaysField Is Nothing OrElse index < 0 OrElse index >= coolingDesignDaysField.Count Then Return Nothing
        Return coolingDesignDaysField(index)
    End Function

    Public Function AddHeatingDesignDay() As HeatingDesignDay
        If heatingDesignDaysField Is Nothing Then heatingDesignDaysField = New List(Of HeatingDesignDay)
        Dim dd As New HeatingDesignDay()
        heatingDesignDaysField.Add(dd)
        Return dd
    End Function

    ''' <summary>0-based; Nothing past the last one.</summary>
    Public Function GetHeatingDesignDay(index As Integer) As HeatingDesignDay
        If heatingDesignDaysField Is Nothing OrElse index < 0 OrElse index >= heatingDesignDaysField.Count Then Return Nothing
        Return heatingDesignDaysField(index)
    End Function
End Class
