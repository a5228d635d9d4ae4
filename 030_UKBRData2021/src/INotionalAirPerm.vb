''' <summary>
''' Contract returning notional zone air permeability from lit type, cladding, heating and GIA.
''' </summary>
Public Interface INotionalAirPerm
    Function NotionalZoneAirPermLookup(ByVal actLitType As LitType, ByVal isActMetalClad As Boolean, ByVal isHeatedOnly As Boolean, ByVal GIA As Double) As Double

End Interface
