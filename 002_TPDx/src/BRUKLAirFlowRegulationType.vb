''' <summary>
''' Holds one AirFlowRegulationType value for display and saving: the parameterised constructor or
''' the Type property sets the single field, ToString renders it through BRUKLFuncs, and Serialise
''' writes it as an enum under the name "value".
''' </summary>
Public Class BRUKLAirFlowRegulationType
    Implements IXmlSerialise

    Sub New()

    End Sub

    Public Sub New(value As AirFlowRegulationType)
        _val = value
    End Sub

    Public Overrides Function ToString() As String
        Return BRUKLFuncs.AirFlowRegulationTypeToString(_val)
    End Function

    Private _val As AirFlowRegulationType
    Public Property Type As AirFlowRegulationType
        Set(value As AirFlowRegulationType)
            _val = value
        End Set
        Get
            Return _val
        End Get
    End Property

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum(Of AirFlowRegulationType)("value", _val)
    End Sub

End Class
