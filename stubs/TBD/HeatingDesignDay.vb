' Stand-in for the host's TBD type library: a heating design day of the building (its design-day profile with weather and day type).
<DataContract(IsReference:=True)>
Public Class HeatingDesignDay
    <DataMember> Public Property name As String = ""
    <DataMember> Private designDayField As New DesignDay()

    ''' <summary>The one design day it holds (index 0); Nothing otherwise.</summary>
    Public Function GetDesignDay(index As Integer) As DesignDay
        If index <> 0 Then Return Nothing
        Return designDayField
    End Function
End Class
