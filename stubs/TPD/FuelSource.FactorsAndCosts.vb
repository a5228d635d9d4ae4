' Stand-in for the host's TPD type library: a fuel source of the energy centre.
Partial Public Class FuelSource
    Implements IFuelSource

    Friend ReadOnly CO2MonthlyValues As New SortedDictionary(Of Integer, Double)
    Friend ReadOnly PEFMonthlyValues As New SortedDictionary(Of Integer, Double)
    Public Property Electrical As Integer
    Public Property CO2Factor As Double
    Public Property PrimaryEnergyFactor As Double
    Public Property PeakCost As Double
    Public Property OffPeakCost As Double
    Public Property TimeOfUseType As tpdTimeOfUseType
    Public Property CO2TimeOfUseType As tpdTimeOfUseType
    Public Property PEFTimeOfUseType As tpdTimeOfUseType

    Public Sub SetCO2MonthlyValue(month As Integer, value As Double)
        CO2MonthlyValues(month) = value
    End Sub

    Public Sub SetPEFMonthlyValue(month As Integer, value As Double)
        PEFMonthlyValues(month) = value
    End Sub

    ''' <summary>The cost at that hour of the year: the peak cost every hour here.</summary>
    Public Function GetHourlyValue(hour As Integer) As Double
        Return PeakCost
    End Function

    ''' <summary>The cost over the year at that hour: the peak cost here.</summary>
    Public Function GetYearlyValue(hour As Integer) As Double
        Return PeakCost
    End Function
End Class
