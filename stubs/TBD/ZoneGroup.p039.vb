' Stand-in for the host's TBD type library: a zone group's type (1 = HVAC group) and design factors, its zones by index (for 039).
Partial Public Class ZoneGroup
    <DataMember> Public Property type As Integer
    <DataMember> Public Property heatingDesignFactor As Single = 1
    <DataMember> Public Property coolingDesignFactor As Single = 1

    ''' <summary>0-based; Nothing past the last zone.</summary>
    Public Function GetZone(index As Integer) As zone
        If index < 0 OrElse index >= zonesField.Count Then Return Nothing
        Return zonesField(index)
    End Function
End Class
