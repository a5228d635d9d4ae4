' Copying an item with HVAC monitoring on gives hourly values of 95 from a stored 100, the same as
' the original reads.
Imports UKBRData2021

Public Class ResultItemTests
    <Fact>
    Public Sub CopyOfAMonitoredItemReadsTheSameValues()
        Dim item As New ResultItem() With {.HourlyValues = Enumerable.Repeat(100.0F, 8760).ToArray(), .HVACMonitoring = True}
        Dim copy As New ResultItem(item, New Dictionary(Of TPDx2021.IFuelSource, TPDx2021.IFuelSource))
        Assert.Equal(95.0F, copy.HourlyValues(0), 3)
        Assert.Equal(item.HourlyValues, copy.HourlyValues)
    End Sub
End Class
