' Stand-in for the host's TBD type library: the rest of profile as 025 uses it.
Partial Public Class profile
    ''' <summary>The hour values of an annual profile, 1 to 8760.</summary>
    Public Property yearlyValues(index As Integer) As Single
        Get
            Return hourlyValues(index)
        End Get
        Set(v As Single)
            hourlyValues(index) = v
        End Set
    End Property
End Class
