Imports tpdx = TPDx2021
Public Interface IResultItem
    Inherits tpdx.IXmlSerialise

    Sub SetFuelSource(ByVal y As tpdx.IFuelSource)
    Sub SetObject(ByVal obj As Object)
    Sub SettpdxRenewObject(ByVal y As tpdx.Renewable)
    Function GetObject() As Object
    ''' <summary>
    ''' Returns Single, while the collection sums return Double.
    ''' </summary>
    Function GetMonthlyNonZeroResults() As Single()

End Interface
