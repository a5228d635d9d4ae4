' Copy is given an empty fuel-source map, yet the copy must still report the ancillary fan and
' pump loads, scaled by the area passed to the source's constructor.
Imports UKBRData2021

Public Class ResultCopyTests
    <Fact>
    Public Sub CopiedAuxiliaryResultsKeepTheAncillaryLoad()
        Dim source As New AuxiliaryResultItemCollectionActAndNot(100) With {.AncillaryFanLoadKWHPerM2 = 2, .AncillaryPumpLoadKWHPerM2 = 1}
        Dim copy As New AuxiliaryResultItemCollectionActAndNot()
        copy.Copy(source, New Dictionary(Of TPDx2021.IFuelSource, TPDx2021.IFuelSource))

        ' (2 + 1) kWh/m2 x 1000 x 100 m2, as the source reports it
        Assert.Equal(300000, copy.GetAncillaryConsumption(ResultTimeStepType.Annual)(0), 6)
    End Sub
End Class
