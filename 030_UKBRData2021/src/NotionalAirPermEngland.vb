''' <summary>
''' Maps a zone's lighting arrangement to a fixed air permeability value: 3 for unlit or side-lit
''' zones and 5 for roof-lit ones.
''' </summary>
Public Class NotionalAirPermEngland
    Implements INotionalAirPerm

    Function NotionalZoneAirPermLookup(actLitType As LitType, isActMetalClad As Boolean, isHeatedOnly As Boolean, GIA As Double) As Double Implements INotionalAirPerm.NotionalZoneAirPermLookup
        ' A metal-clad zone always takes the roof-lit value of 5, whatever lit type was passed.
        If isActMetalClad Then actLitType = LitType.Roof_Lit

        Select Case actLitType
            Case LitType.No_Lit, LitType.Side_Lit
                Return 3
            Case LitType.Roof_Lit
                Return 5
            Case Else
                Throw New NotImplementedException
        End Select


    End Function
End Class
