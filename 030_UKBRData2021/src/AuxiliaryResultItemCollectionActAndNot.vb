' Holds auxiliary fan and pump energy results and turns them into totals for a chosen timestep.
' SumResults first adds the detailed result items in the base Collection, then spreads monthly
' series and an ancillary load over the period. The ancillary load comes from the per-area figures
' and FloorArea. Two registry flags decide, for fans and for pumps separately, whether the
' detailed items or the matching SBEM monthly series are counted, so the same load is not counted
' twice. Clear, Copy, Serialise and the data dump all handle the same five monthly series.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports TPDx2021

''' <summary>
''' A collection of the SBEM results
''' </summary>
Public Class AuxiliaryResultItemCollectionActAndNot : Inherits AuxiliaryResultItemCollectionAbstract

  ''' <summary>
  ''' These monthly series are filled by the setters below and read month by month by the base
  ''' spreading helper. Clear empties them, and Copy refills them value by value.
  ''' </summary>
  Private SBEMAuxFanField As Collection(Of Double) = New Collection(Of Double)
  Private SBEMAuxPumpField As Collection(Of Double) = New Collection(Of Double)
  Private IntegralFanField As Collection(Of Double) = New Collection(Of Double)
  Private SecondaryCircPumpField As Collection(Of Double) = New Collection(Of Double)

  ''' <summary>
  ''' FloorArea scales both per-area ancillary loads in CalculateAncillaryLoad. It stays 0 unless it
  ''' is set directly, by the area constructor or by Copy, and while it is 0 the ancillary load adds
  ''' nothing.
  ''' </summary>
  Public Property FloorArea As Double = 0
  Public Property AncillaryFanLoadKWHPerM2 As Double = 0
  Public Property AncillaryPumpLoadKWHPerM2 As Double = 0

  Public Sub SetSBEMAuxFan(ByVal vals As Double())
    SetSBEMValues(SBEMAuxFanField, vals)
  End Sub

  Public Sub SetSBEMAuxPump(ByVal vals As Double())
    SetSBEMValues(SBEMAuxPumpField, vals)
  End Sub

  Public Sub SetIntegralFans(ByVal vals As Double())
    SetSBEMValues(IntegralFanField, vals)
  End Sub

  Public Sub SetSecondaryCircPump(ByVal vals As Double())
    SetSBEMValues(SecondaryCircPumpField, vals)
  End Sub

  Public Overrides Sub Clear()
    SBEMAuxFanField.Clear()
    SBEMAuxPumpField.Clear()
    AdditionalExtractField.Clear()
    IntegralFanField.Clear()
    SecondaryCircPumpField.Clear()
    MyBase.Clear()
  End Sub

  ''' <summary>
  ''' This passes True to the shared base helper, while CalculatePrimaryEnergyConsumption passes
  ''' False to the same helper.
  ''' </summary>
  Public Overrides Function CalculateCO2Emissions(ByVal timestep As ResultTimeStepType) As Double()
    Return CalculateAuxMonthlyConsumptionMultipliedByFactors(True, timestep)
  End Function

  Public Overrides Function CalculatePrimaryEnergyConsumption(ByVal timestep As ResultTimeStepType) As Double()
    Return CalculateAuxMonthlyConsumptionMultipliedByFactors(False, timestep)
  End Function

  Public Overrides Function SumResults(ByVal timestep As ResultTimeStepType) As Double()
    Dim results As Double() = ArrayHelpers.SetupNewResultsArray(timestep)
    ' Both flags are read from the per-user application registry on every call and default to
    ' False when absent, so by default no detailed fan or pump item is summed.
    Dim pumpsum As Boolean = CBool(Application.UserAppDataRegistry.GetValue("PumpCalc", False))
    Dim fansum As Boolean = CBool(Application.UserAppDataRegistry.GetValue("FanCalc", False))

    'the following condition excludes all auxillary pumprelated and fan related load from the summation if settings dictate that pumps and fmpd are not to be included in calc
    For Each RI As IResultItem In Collection
      ' Only Fan items with FanCalc set and Pump items with PumpCalc set are added; items of any
      ' other component type never reach this total.
      If (RI.ComponentType = ResultComponentType.Fan And fansum) Or (RI.ComponentType = ResultComponentType.Pump And pumpsum) Then results = SumResultItemLoad(timestep, results, RI)
    Next

    'Then, once detailed ressults are calculated, we need to add in the old SBEM cumilative figures
    If Collection.Count > 0 Then
      ' Nothing below runs unless at least one detailed item exists, so an empty collection
      ' returns the fresh array unchanged. Each SBEM series stands in for its detailed items only
      ' when its flag is off: with FanCalc on and PumpCalc off, Fan items and the SBEM pump series
      ' count, but Pump items and the SBEM fan series do not.
      If Not pumpsum Then results = CalculatePeriodicConsumptionFromMonthlySBEMResults(SBEMAuxPumpField, timestep, results)
      If Not fansum Then results = CalculatePeriodicConsumptionFromMonthlySBEMResults(SBEMAuxFanField, timestep, results)
      ' Extract, integral fan, secondary pump and ancillary loads are added whatever the flags
      ' say.
      results = CalculatePeriodicConsumptionFromMonthlySBEMResults(AdditionalExtractField, timestep, results)
      results = CalculatePeriodicConsumptionFromMonthlySBEMResults(IntegralFanField, timestep, results)
      results = CalculatePeriodicConsumptionFromMonthlySBEMResults(SecondaryCircPumpField, timestep, results)
      results = CalculateAncillaryLoad(timestep, results)
    End If

    Return results

  End Function

  Public Overrides Function SumResultsForAFuelSource(ByVal timestep As ResultTimeStepType, ByVal fs As IFuelSource) As Double()
    Return AuxSumResultsForAFuelSource(timestep, fs)
  End Function

  ''' <summary>
  ''' Each Get method returns one series on its own, spread over timestep into a new array, without
  ''' the flags or the non-empty check that SumResults applies.
  ''' </summary>
  Public Function GetSBEMPumpConsumption(ByVal timestep As ResultTimeStepType) As Double()
    Dim a As Double() = ArrayHelpers.SetupNewResultsArray(timestep)
    a = CalculatePeriodicConsumptionFromMonthlySBEMResults(SBEMAuxPumpField, timestep, a)
    Return a
  End Function

  Public Function GetSBEMFanConsumption(ByVal timestep As ResultTimeStepType) As Double()
    Dim a As Double() = ArrayHelpers.SetupNewResultsArray(timestep)
    a = CalculatePeriodicConsumptionFromMonthlySBEMResults(SBEMAuxFanField, timestep, a)
    Return a
  End Function

  Public Function GetSBEMSecondaryCirculationPumpConsumption(ByVal timestep As ResultTimeStepType) As Double()
    Dim a As Double() = ArrayHelpers.SetupNewResultsArray(timestep)
    a = CalculatePeriodicConsumptionFromMonthlySBEMResults(SecondaryCircPumpField, timestep, a)
    Return a
  End Function

  Public Function GetSBEMIntegralFanConsumption(ByVal timestep As ResultTimeStepType) As Double()
    Dim a As Double() = ArrayHelpers.SetupNewResultsArray(timestep)
    a = CalculatePeriodicConsumptionFromMonthlySBEMResults(IntegralFanField, timestep, a)
    Return a
  End Function

  Public Function GetAncillaryConsumption(ByVal timestep As ResultTimeStepType) As Double()
    Dim a As Double() = ArrayHelpers.SetupNewResultsArray(timestep)
    a = CalculateAncillaryLoad(timestep, a)
    Return a
  End Function

  Public Overrides Sub AddResultsToDataDump(ByRef data(,) As String, ByRef col As Integer, ByVal collectionNameString As String, Optional ByVal buildingarea As Single = 0)
    AddAuxResultToDataDump("SBEM Fans", SBEMAuxFanField, data, col)
    AddAuxResultToDataDump("SBEM Pumps", SBEMAuxPumpField, data, col)
    AddAuxResultToDataDump("Additional Extract", AdditionalExtractField, data, col)
    AddAuxResultToDataDump("Integral Fans", IntegralFanField, data, col)
    AddAuxResultToDataDump("SecondaryCircPump", SecondaryCircPumpField, data, col)
  End Sub

  Private Function CalculateAncillaryLoad(ByVal timestep As ResultTimeStepType, ByVal result As Double()) As Double()

    ' The per-area loads are multiplied by 1000 and by FloorArea. With fan 2, pump 1 and FloorArea
    ' 100, the annual total is 3 × 1000 × 100 = 300000.
    Dim anAnnualAncillaryConsumption As Double = (AncillaryFanLoadKWHPerM2 + AncillaryPumpLoadKWHPerM2) * 1000 * FloorArea

    Select Case timestep

      Case ResultTimeStepType.Annual
        result(0) += anAnnualAncillaryConsumption
      Case ResultTimeStepType.Monthly
        For i = 0 To 11
          result(i) += anAnnualAncillaryConsumption / 12
        Next
      ' Weeks 0 to 51 each get 7/365 of the year and index 52 gets a single day, so the 53 entries
      ' cover 52 × 7 + 1 = 365 days. With 300000, a full week gets about 5753.4 and the last entry
      ' about 821.9.
      Case ResultTimeStepType.Weekly
        For i = 0 To 52
          If i = 52 Then
            result(i) += anAnnualAncillaryConsumption / 365
          Else
            result(i) += anAnnualAncillaryConsumption / 365 * 7
          End If
        Next
      Case ResultTimeStepType.Daily
        For i = 0 To 364
          result(i) += anAnnualAncillaryConsumption / 365
        Next
      ' Hourly values are spread evenly over 8760 hours. Quarter matches no case, so the result
      ' comes back unchanged.
      Case ResultTimeStepType.Hourly
        For i = 0 To 8759
          result(i) += anAnnualAncillaryConsumption / 8760
        Next

    End Select

    Return result

  End Function

  ''' <summary>
  ''' The scalar values are written between the series, with the secondary pump series last, and
  ''' then the base class writes its own part.
  ''' </summary>
  Public Overrides Sub Serialise(ByVal node As XmlWrapper)
    node.Serialise("SBEMAuxFan", SBEMAuxFanField)
    node.Serialise("SBEMAuxPump", SBEMAuxPumpField)
    node.Serialise("AdditionalExtract", AdditionalExtractField)
    node.Serialise("IntegralFan", IntegralFanField)
    node.Serialise("AncillaryFanLoad", AncillaryFanLoadKWHPerM2)
    node.Serialise("AncillaryPumpLoad", AncillaryPumpLoadKWHPerM2)
    node.Serialise("FloorArea", FloorArea)
    node.Serialise("SecondaryCircPumpField", SecondaryCircPumpField)
    MyBase.Serialise(node)
  End Sub

  Public Overrides Sub Copy(itemToCopy As IResultItemCollection, ByVal fsrc As Dictionary(Of IFuelSource, IFuelSource))
    ' Only an instance of this same class has its series and scalars copied; for any other type,
    ' just the base part is copied. Values go into this object's own collections, so later changes
    ' to the source's collections do not reach them.
    Dim aroric As AuxiliaryResultItemCollectionActAndNot = TryCast(itemToCopy, AuxiliaryResultItemCollectionActAndNot)
    If aroric IsNot Nothing Then
      If aroric.SBEMAuxFanField IsNot Nothing Then
        SBEMAuxFanField.Clear()
        For Each s In aroric.SBEMAuxFanField
          SBEMAuxFanField.Add(s)
        Next
      End If
      If aroric.SBEMAuxPumpField IsNot Nothing Then
        SBEMAuxPumpField.Clear()
        For Each s In aroric.SBEMAuxPumpField
          SBEMAuxPumpField.Add(s)
        Next
      End If
      If aroric.AdditionalExtractField IsNot Nothing Then
        AdditionalExtractField.Clear()
        For Each s In aroric.AdditionalExtractField
          AdditionalExtractField.Add(s)
        Next
      End If
      If aroric.IntegralFanField IsNot Nothing Then
        IntegralFanField.Clear()
        For Each s In aroric.IntegralFanField
          IntegralFanField.Add(s)
        Next
      End If
      If aroric.SecondaryCircPumpField IsNot Nothing Then
        SecondaryCircPumpField.Clear()
        For Each s In aroric.SecondaryCircPumpField
          SecondaryCircPumpField.Add(s)
        Next
      End If
      FloorArea = aroric.FloorArea
      AncillaryFanLoadKWHPerM2 = aroric.AncillaryFanLoadKWHPerM2
      AncillaryPumpLoadKWHPerM2 = aroric.AncillaryPumpLoadKWHPerM2
    End If
    MyBase.Copy(itemToCopy, fsrc)
  End Sub

  Public Sub New()
    MyBase.New
  End Sub

  ''' <summary>
  ''' Setting FloorArea here lets CalculateAncillaryLoad scale the per-area loads without a separate
  ''' assignment.
  ''' </summary>
  Public Sub New(ByVal area As Double)
    MyBase.New
    Me.FloorArea = area
  End Sub

End Class
