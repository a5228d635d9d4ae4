' Stores SBEM monthly figures as collections of doubles and turns them into results for a chosen
' timestep, or into one column of a text dump. Each read passes through SBEMMonthlyValue, which
' folds a 24-value list into 12 monthly totals. Both
' CalculatePeriodicConsumptionFromMonthlySBEMResults and AddAuxResultToDataDump call it. The
' periodic method adds into the caller's array rather than assigning, so values already in that
' array are kept and summed.
Imports System.Collections.ObjectModel
Imports TPDx2021

''' <summary>
''' The common part of the auxiliary result collections: the detailed items plus monthly SBEM
''' figures held as lists (0-11 the months, 12-23 the monitored months where 24 are held).
''' </summary>
Public MustInherit Class AuxiliaryResultItemCollectionAbstract : Inherits ResultItemCollection

  Protected AdditionalExtractField As Collection(Of Double) = New Collection(Of Double)

  Public Sub SetAdditionalExtract(ByVal vals As Double())
    SetSBEMValues(AdditionalExtractField, vals)
  End Sub

  Protected Shared Sub SetSBEMValues(ByVal field As Collection(Of Double), ByVal vals As Double())
    ' A null or empty array leaves the stored values as they were instead of clearing them.
    If vals IsNot Nothing AndAlso vals.Count <> 0 Then
      field.Clear()
      For Each v In vals
        field.Add(v)
      Next
    End If
  End Sub

  ''' <summary>
  ''' month is 0-based; monitored months (12-23) count at 0.95 as in the SBEM figures.
  ''' </summary>
  Protected Shared Function SBEMMonthlyValue(ByVal field As Collection(Of Double), ByVal month As Integer) As Double
    If field.Count < 12 Then Return 0
    ' For example, month 2 of a 24-value list returns field(2) plus 0.95 times field(14). A list
    ' holding 12 to 23 values returns field(month) alone.
    If field.Count = 24 Then Return field(month) + field(month + 12) * 0.95
    Return field(month)
  End Function

  Protected Shared Function CalculatePeriodicConsumptionFromMonthlySBEMResults(ByVal field As Collection(Of Double), ByVal timestep As ResultTimeStepType, ByVal result As Double()) As Double()
    Select Case timestep
      ' The result array must hold at least 1, 12, 53, 365 or 8760 entries for the annual,
      ' monthly, weekly, daily or hourly step.
      Case ResultTimeStepType.Annual
        For i = 0 To 11
          result(0) += SBEMMonthlyValue(field, i)
        Next
      Case ResultTimeStepType.Monthly
        For i = 0 To 11
          result(i) += SBEMMonthlyValue(field, i)
        Next
      Case ResultTimeStepType.Weekly
        For i = 0 To 52
          Dim days As WeekPeriod = TimePeriods.GetStartDayAndEndDayForWeek(i + 1)
          For j = days.StartDay To days.EndDay
            Dim Month As Integer = TimePeriods.GetMonthFromDayNo(j)
            result(i) += SBEMMonthlyValue(field, Month - 1) / TimePeriods.GetNoOfDaysInMonth(Month)
          Next
        Next
      Case ResultTimeStepType.Daily
        For i = 0 To 364
          Dim Month As Integer = TimePeriods.GetMonthFromDayNo(i + 1)
          result(i) += SBEMMonthlyValue(field, Month - 1) / TimePeriods.GetNoOfDaysInMonth(Month)
        Next
      Case ResultTimeStepType.Hourly
        For i As Integer = 0 To 8759
          Dim Month As Integer = TimePeriods.GetMonthFromDayNo(TimePeriods.GetDayNoFromHour(i + 1))
          ' Each hour gets its month's total over days times 24. For example, 744 Wh in a 31-day
          ' month gives 1 Wh per hour.
          result(i) += SBEMMonthlyValue(field, Month - 1) / (TimePeriods.GetNoOfDaysInMonth(Month) * 24)
        Next
    End Select
    Return result
  End Function

  ''' <summary>
  ''' One dump column: 6 the name, 7 the fuel, 8 the CO2 factor, 9 the unit, 10 to 21 the months.
  ''' </summary>
  Protected Sub AddAuxResultToDataDump(ByVal name As String, ByVal field As Collection(Of Double), ByRef data(,) As String, ByRef col As Integer)
    data(col, 6) = name
    data(col, 7) = Collection.First.FuelSource.Name.Replace(",", "_")
    data(col, 8) = Collection.First.FuelSource.CO2Factor.ToString.Replace(",", ".")
    data(col, 9) = "Wh"
    For i As Integer = 0 To 11
      ' A month that throws is written as "-", so one bad value does not stop the dump.
      Try
        data(col, 10 + i) = SBEMMonthlyValue(field, i).ToString.Replace(",", ".")
      Catch ex As Exception
        data(col, 10 + i) = "-"
      End Try
    Next
    ' col is passed ByRef, so the next call writes to the next column.
    col += 1
  End Sub

End Class
