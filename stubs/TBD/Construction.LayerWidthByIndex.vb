' Stand-in for the host's TBD type library: the rest of Construction, the layer width by index as 006 reads it.
Partial Public Class Construction
    ''' <summary>The width of layer index (1-based) as built into this construction; the same value as materialWidth.</summary>
    Public ReadOnly Property item(index As Integer) As Single
        Get
            Return materialWidth(index)
        End Get
    End Property
End Class
