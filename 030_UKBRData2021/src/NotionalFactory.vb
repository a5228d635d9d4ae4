''' <summary>
''' Picks the 2021 notional-building implementation for England, Scotland or Wales, and throws
''' NotImplementedException for any other country.
''' </summary>
Public Class NotionalFactory


    Public Shared Function CreateNotionalBuilding(country As CountryType) As INotionalBuilding

        Select Case country
            Case CountryType.England
                Return New NotionalBuildingEngland2021
            Case CountryType.Scotland
                Return New NotionalBuildingScotland2021
            Case CountryType.Wales
                Return New NotionalBuildingWales2021
            ' Both Irish jurisdictions throw the same exception as an unrecognised value.
            Case CountryType.NorthernIreland, CountryType.RepublicOfIreland
                Throw New NotImplementedException

            Case Else
                Throw New NotImplementedException
        End Select
    End Function

End Class
