Public Class BRUKLHEPAFilterType
    Implements IXmlSerialise

    Sub New()

    End Sub

    Sub New(value As HEPAFilterType)
        _val = value
    End Sub

    ''' <summary>
    ''' Display text comes from BRUKLFuncs, for the grid and picker.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return BRUKLFuncs.HEPAFilterTypeToString(_val)
    End Function

    Private _val As HEPAFilterType
    Public Property Type As HEPAFilterType
        Set(value As HEPAFilterType)
            _val = value
        End Set
        Get
            Return _val
        End Get
    End Property

    ''' <summary>
    ''' Saves only the enum value, under the name "value".
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum(Of HEPAFilterType)("value", _val)
    End Sub

End Class
