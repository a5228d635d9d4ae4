Public Class RegulationObject
    Implements IXmlSerialise

    ''' <summary>
    ''' The base version returns no copy, and Serialise below writes nothing.
    ''' </summary>
    Public Overridable Function Clone(proj As Model) As RegulationObject
        Return Nothing
    End Function

    Public Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise

    End Sub

End Class
