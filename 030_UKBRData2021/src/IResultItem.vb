' A contract for an XML-serialisable result series linked to a fuel source or another object. Only
' the hourly values are writable; the coarser aggregates are read-only.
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
    Property HourlyValues As Single()
    ReadOnly Property DailyValues As Single()
    ReadOnly Property WeeklyValues As Single()
    ReadOnly Property MonthlyValues As Single()
    ReadOnly Property AnnualValue As Single
    ''' <summary>
    ''' This is a default property, so item(m) gets or sets a monthly sum, and the index base of m
    ''' is left to implementers.
    ''' </summary>
    Default Property MonthlySum(m As Integer) As Double
    Property FuelSource As tpdx.IFuelSource
    Property ComponentType As ResultComponentType

End Interface
