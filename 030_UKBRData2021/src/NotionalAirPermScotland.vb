''' <summary>
''' Notional zone air permeability for Scotland: the repository holds only the England table, which
''' this takes as it stands.
''' </summary>
Public Class NotionalAirPermScotland
    Inherits NotionalAirPermEngland
End Class
