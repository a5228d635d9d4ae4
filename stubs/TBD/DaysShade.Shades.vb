' Stand-in for the host's TBD type library: the rest of DaysShade as 041 uses it.
Partial Public Class DaysShade
    Friend ReadOnly Property Shades As List(Of SurfaceShade)
        Get
            Return shadesField
        End Get
    End Property
End Class
