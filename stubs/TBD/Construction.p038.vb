' Stand-in for the host's TBD type library: a construction, its layers (1-based, layer 1 inside, the last outside) and the values worked out from them.
Partial Public Class Construction
    ''' <summary>The inside layer (layer 1) is a blind.</summary>
    Public ReadOnly Property internalBlind As Boolean
        Get
            Return layers.Count > 0 AndAlso layers(0).isBlind
        End Get
    End Property

    ''' <summary>The outside layer (the last one) is a blind.</summary>
    Public ReadOnly Property externalBlind As Boolean
        Get
            Return layers.Count > 0 AndAlso layers(layers.Count - 1).isBlind
        End Get
    End Property
End Class
