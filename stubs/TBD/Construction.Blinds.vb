' Stand-in for the host's TBD type library: a construction, its layers (1-based, layer 1 inside, the last outside) and the values worked out from them.
Partial Public Class Construction
    ''' <summary>The inside layer (layer 1) is a blind.</summary>
    Public Property internalBlind As Boolean
        Get
            Return layers.Count > 0 AndAlso layers(0).isBlind
        End Get
        Set(value As Boolean)
            ' worked out from the layers; a copied value is not kept
        End Set
    End Property

    ''' <summary>The outside layer (the last one) is a blind.</summary>
    Public Property externalBlind As Boolean
        Get
            Return layers.Count > 0 AndAlso layers(layers.Count - 1).isBlind
        End Get
        Set(value As Boolean)
            ' worked out from the layers; a copied value is not kept
        End Set
    End Property
End Class
