' Stand-in for the host's TBD type library: a profile's values over the year, hours 1 to 8760 (for 039).
Partial Public Class profile
    Public Property yearlyValues(index As Integer) As Single
        Get
            Return valuesField(index)
        End Get
        Set(v As Single)
            valuesField(index) = v
        End Set
    End Property
End Class
