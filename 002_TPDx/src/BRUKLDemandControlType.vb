''' <summary>
''' Holds one DemandControlType value in a private field: ToString gives its display text,
''' Coefficient looks up a number for it, and Serialise writes it as an enum under the name "value".
''' </summary>
Public Class BRUKLDemandControlType
    Implements IXmlSerialise

    Sub New()

    End Sub

    Public Sub New(value As DemandControlType)
        _val = value
    End Sub

    Public Overrides Function ToString() As String
        Return BRUKLFuncs.DemandControlTypeToString(_val)
    End Function

    Private _val As DemandControlType
    Public Property Type As DemandControlType
        Set(value As DemandControlType)
            _val = value
        End Set
        Get
            Return _val
        End Get
    End Property

    ''' <summary>
    ''' Recomputed on every read from Type via BRUKLFuncs, so it follows any change to Type at once.
    ''' </summary>
    ReadOnly Property Coefficient As Double
        Get
            Return BRUKLFuncs.DemandControlCoeffLookup(Type)
        End Get
    End Property

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum(Of DemandControlType)("value", _val)
    End Sub

End Class
