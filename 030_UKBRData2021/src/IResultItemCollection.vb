''' <summary>
''' Contract for an XML-serialisable collection of result items that can be added to, cleared, or
''' copied with a fuel-source mapping. It reduces its items to per-timestep arrays of summed
''' results, CO2 emissions or primary energy, optionally for a single fuel source. It also gives a
''' peak annual value and can write its items into a tabular data dump.
''' </summary>
Public Interface IResultItemCollection
    Inherits TPDx2021.IXmlSerialise

    ReadOnly Property Collection As Collections.ObjectModel.Collection(Of IResultItem)
    ReadOnly Property Count As Integer
    Sub Add(ByVal resultItem As IResultItem)
    Sub Clear()
    Sub Copy(ByVal itemToCopy As IResultItemCollection, ByVal fsrc As Generic.Dictionary(Of TPDx2021.IFuelSource, TPDx2021.IFuelSource))

    Function CalculateCO2Emissions(ByVal timestep As ResultTimeStepType) As Double()
    Function CalculatePrimaryEnergyConsumption(ByVal timestep As ResultTimeStepType) As Double()

    Function SumResults(ByVal timestep As ResultTimeStepType) As Double()
    Function SumResultsForAFuelSource(ByVal timestep As ResultTimeStepType, ByVal fs As TPDx2021.IFuelSource) As Double()
    Function PeakAnnualResult() As Double

    Sub AddResultsToDataDump(ByRef data(,) As String, ByRef col As Integer, ByVal collectionNameString As String, Optional ByVal buildingarea As Single = 0)

End Interface
