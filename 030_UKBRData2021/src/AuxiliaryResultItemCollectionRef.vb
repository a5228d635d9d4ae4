' Holds auxiliary results as detailed fan and pump result items in the base Collection, plus a
' single twelve-month SBEM series and the extract series, and turns them into totals for a chosen
' timestep. SumResults adds detailed items under the PumpCalc and FanCalc registry flags, then
' adds the monthly series and the extract series. CalculateSBEMRefAuxConsumption spreads each
' month's value evenly over that month's days or hours. The data dump writes the monthly series at
' index col ahead of the extract series.
Imports System.Collections.ObjectModel
Imports System.Windows.Forms
Imports TPDx2021

''' <summary>
''' A collection of the SBEM results
''' </summary>
Public Class AuxiliaryResultItemCollectionRef : Inherits AuxiliaryResultItemCollectionAbstract

  Private SBEMAuxRefField As Collection(Of Double) = New Collection(Of Double)

  Public Sub SetSBEMAuxRef(ByVal vals As Double())
    ' A null or empty array leaves the stored months untouched. Otherwise the first twelve values
    ' replace them, so the array must hold at least twelve, and any values beyond twelve are
    ' ignored.
    If vals IsNot Nothing AndAlso vals.Count <> 0 Then
      SBEMAuxRefField.Clear()
      For i As Integer = 0 To 11
        SBEMAuxRefField.Add(vals(i))
      Next
    End If
  End Sub

  Public Overrides Sub Clear()
    SBEMAuxRefField.Clear()
    AdditionalExtractField.Clear()
    MyBase.Clear()
  End Sub

  Public Overrides Function SumResults(ByVal timestep As ResultTimeStepType) As Double()
    Dim results As Double() = ArrayHelpers.SetupNewResultsArray(timestep)
    Dim pumpsum As Boolean = CBool(Application.UserAppDataRegistry.GetValue("PumpCalc", False))
    Dim fansum As Boolean = CBool(Application.UserAppDataRegistry.GetValue("FanCalc", False))

    'the following condition excludes all auxillary pumprelated and fan related load from the summation if settings dictate that pumps and fmpd are not to be included in calc
    For Each RI As IResultItem In Collection
      If (RI.ComponentType = ResultComponentType.Fan And fansum) Or (RI.ComponentType = ResultComponentType.Pump And pumpsum) Then results = SumResultItemLoad(timestep, results, RI)
    Next

    'Then, once detailed ressults are calculated, we need to add in the old SBEM cumilative figures
    If Collection.Count > 0 Then
      ' Both series are added whatever the flags say, but only when at least one detailed item
      ' exists; otherwise the fresh array is returned unchanged.
      results = CalculateSBEMRefAuxConsumption(timestep, results)
      results = CalculatePeriodicConsumptionFromMonthlySBEMResults(AdditionalExtractField, timestep, results)
    End If

    Return results

  End Function

  Public Overrides Function CalculateCO2Emissions(ByVal timestep As ResultTimeStepType) As Double()
    Return CalculateAuxMonthlyConsumptionMultipliedByFactors(True, timestep)
  End Function

  Public Overrides Function CalculatePrimaryEnergyConsumption(ByVal timestep As ResultTimeStepType) As Double()
    Return CalculateAuxMonthlyConsumptionMultipliedByFactors(False, timestep)
  End Function

  Public Overrides Function SumResultsForAFuelSource(ByVal timestep As ResultTimeStepType, ByVal fs As IFuelSource) As Double()
    Return AuxSumResultsForAFuelSource(timestep, fs)
  End Function

  ''' <summary>
  ''' Returns the monthly series alone, spread over timestep, with no flags and no emptiness check.
  ''' </summary>
  Public Function GetSBEMConsumption(ByVal timestep As ResultTimeStepType) As Double()
    Dim a As Double() = ArrayHelpers.SetupNewResultsArray(timestep)
    a = CalculateSBEMRefAuxConsumption(timestep, a)
    Return a
  End Function

  Public Function GetAdditionalExtractConsumption(ByVal timestep As ResultTimeStepType) As Double()
    Dim a As Double() = ArrayHelpers.SetupNewResultsArray(timestep)
    a = CalculatePeriodicConsumptionFromMonthlySBEMResults(AdditionalExtractField, timestep, a)
    Return a
  End Function

  Public Overrides Sub AddResultsToDataDump(ByRef data(,) As String, ByRef col As Integer, ByVal collectionNameString As String, Optional ByVal buildingarea As Single = 0)

    'add the Name of the collection, We place the collection name at index 6 as that is the column in the csv file to display the collection name.
    data(col, 6) = collectionNameString

    'we need the fuel type also
    data(col, 7) = Collection.First.FuelSource.Name.Replace(",", "_")

    'then co2 factor
    data(col, 8) = Collection.First.FuelSource.CO2Factor.ToString.Replace(",", ".")

    ' The unit label is fixed as Wh. The fuel name and CO2 factor above come from the first item
    ' in Collection, which must therefore hold at least one item or First throws.
    data(col, 9) = "Wh"

    'now we add the results
    For i As Integer = 0 To 11
      ' Months 0 to 11 go to columns 10 to 21, and any month that cannot be read is written as "-"
      ' instead of stopping the dump.
      Try
        data(col, 10 + i) = SBEMMonthlyAuxRef(i).ToString.Replace(",", ".")
      Catch ex As Exception
        data(col, 10 + i) = "-"
      End Try
    Next

    ' Advancing col here makes the extract series that follows use the next index.
    col += 1

    AddAuxResultToDataDump("Additional Extract", AdditionalExtractField, data, col)

  End Sub

  ''' <summary>
  ''' Sums the twelve stored months for the annual figure, or returns 0 when none are stored.
  ''' </summary>
  Protected Function SBEMAuxRef() As Double

    Dim total As Double = 0

    If SBEMAuxRefField.Count <> 0 Then
      For i As Integer = 0 To 11
        total += SBEMAuxRefField(i)
      Next
    End If

    Return total

  End Function

  ''' <summary>
  ''' Month is a zero-based index. Reading returns 0 when no months are stored, but writing has no
  ''' such check and needs the month to exist already.
  ''' </summary>
  Protected Property SBEMMonthlyAuxRef(ByVal month As Integer) As Double
    Get
      If SBEMAuxRefField.Count = 0 Then
        Return 0
      Else
        Return SBEMAuxRefField(month)
      End If
    End Get
    Set(ByVal value As Double)
      SBEMAuxRefField(month) = value
    End Set
  End Property

  Private Function CalculateSBEMRefAuxConsumption(ByVal timestep As ResultTimeStepType, ByVal result As Double()) As Double()

    Select Case timestep
      Case ResultTimeStepType.Annual
        result(0) += SBEMAuxRef()
      Case ResultTimeStepType.Monthly
        For i = 0 To 11
          result(i) += SBEMMonthlyAuxRef(i)
        Next
      Case ResultTimeStepType.Weekly
        For i = 0 To 52
          ' Week numbers passed to TimePeriods are one-based, hence i + 1. Each day of the week
          ' adds its month's value divided by that month's day count.
          Dim days As WeekPeriod = TimePeriods.GetStartDayAndEndDayForWeek(i + 1)
          For j = days.StartDay To days.EndDay
            Dim Month As Integer = TimePeriods.GetMonthFromDayNo(j)
            Dim daysInMonth As Integer = TimePeriods.GetNoOfDaysInMonth(Month)
            ' TimePeriods gives one-based months, hence Month - 1 for the stored index.
            result(i) += SBEMMonthlyAuxRef(Month - 1) / daysInMonth
          Next
        Next
      Case ResultTimeStepType.Daily
        For i = 0 To 364
          Dim Month As Integer = TimePeriods.GetMonthFromDayNo(i + 1)
          Dim daysInMonth As Integer = TimePeriods.GetNoOfDaysInMonth(Month)
          result(i) += SBEMMonthlyAuxRef(Month - 1) / daysInMonth
        Next
      Case ResultTimeStepType.Hourly
        For i As Integer = 0 To 8759
          ' Hour i + 1 is mapped to its day and then to its month, and each hour gets the month's
          ' value over that month's hours. For example, 3100 in a 31-day month gives 3100 / (31 ×
          ' 24) ≈ 4.17 per hour, or 100 per day in the daily case. Quarter matches no case and
          ' leaves the result unchanged.
          Dim Month As Integer = TimePeriods.GetMonthFromDayNo(TimePeriods.GetDayNoFromHour(i + 1))
          Dim daysInMonth As Integer = TimePeriods.GetNoOfDaysInMonth(Month)
          result(i) += SBEMMonthlyAuxRef(Month - 1) / (daysInMonth * 24)
        Next
    End Select

    Return result

  End Function

  Public Overrides Sub Serialise(ByVal node As XmlWrapper)
    node.Serialise("SBEMAuxRef", SBEMAuxRefField)
    node.Serialise("AdditionalExtract", AdditionalExtractField)
    MyBase.Serialise(node)
  End Sub

  Public Overrides Sub Copy(itemToCopy As IResultItemCollection, ByVal fsrc As Dictionary(Of IFuelSource, IFuelSource))
    ' Only another instance of this class has its two series copied, value by value, into this
    ' object's own collections; the base part is copied in every case.
    Dim aric As AuxiliaryResultItemCollectionRef = TryCast(itemToCopy, AuxiliaryResultItemCollectionRef)
    If aric IsNot Nothing Then
      If aric.SBEMAuxRefField IsNot Nothing Then
        SBEMAuxRefField.Clear()
        For Each s In aric.SBEMAuxRefField
          SBEMAuxRefField.Add(s)
        Next

      End If
      If aric.AdditionalExtractField IsNot Nothing Then
        AdditionalExtractField.Clear()
        For Each s In aric.AdditionalExtractField
          AdditionalExtractField.Add(s)
        Next

      End If
    End If
    MyBase.Copy(itemToCopy, fsrc)
  End Sub

  Public Sub New()
    MyBase.New
  End Sub

End Class
