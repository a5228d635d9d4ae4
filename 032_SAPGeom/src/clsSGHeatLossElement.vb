''' <summary>
''' Holds a heat-loss element's name, type, areas, U value and kappa value. HLType is stored as the
''' enum but exposed as Integer through CType.
''' </summary>
Public Class clsSGHeatLossElement

    Private myHLType As modSAPEnums.sapHeatLossType
    Private myUValue As Single

    Property Name As String
    Property HLType As Integer
        Get
            Return myHLType
        End Get
        Set(value As Integer)
            myHLType = CType(value, modSAPEnums.sapHeatLossType)
        End Set
    End Property

    Property GrossArea As Single
    Property OpeningArea As Single
    Property UValue As Single
        Get
            Return myUValue
        End Get
        Set(value As Single)
            myUValue = value
            ' NaN is detected through its string form and only logged; the value is still stored.
            If value.ToString = "NaN" Then
                DBGVITAL("WHAT?")
            End If
        End Set
    End Property
    Property KappaValue As Single

End Class
