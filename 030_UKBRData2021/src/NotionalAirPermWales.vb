''' <summary>
''' Notional zone air permeability for Wales: the repository holds only the England table, which
''' this takes as it stands.
''' </summary>
Public Class NotionalAirPermWales
    Inherits NotionalAirPermEngland
End Class
