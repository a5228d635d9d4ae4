' Finds the lowest occupancy factor between the first and last occupied hours of a day, and the
' smallest such value across days of a 1-based yearly hourly profile.
Imports System.Linq

Public Module MinOccCalcs

    Public Function CalculateMinOccupancyFactorDuringOccPeriodForDay(ByVal occDayArray As Double()) As Double
        If occDayArray Is Nothing Then Throw New ArgumentNullException("occDayArray")
        If Not occDayArray.Length = 24 Then Throw New ArgumentException("occDayArray must have 24 entries")
        Dim firstOccHour As Integer = Integer.MinValue
        Dim lastOccHour As Integer = Integer.MinValue
        ' Hours are numbered 1 to 24, and any nonzero value, including a negative one, counts as
        ' occupied.
        For i As Integer = 1 To 24
            If occDayArray(i - 1) <> 0 Then
                If firstOccHour = Integer.MinValue Then firstOccHour = i
                lastOccHour = i
            End If
        Next
        ' A fully unoccupied day returns Integer.MaxValue, so it never wins the caller's minimum.
        If lastOccHour = Integer.MinValue Then Return Integer.MaxValue
        Dim min As Double = Integer.MaxValue
        ' Zeros inside the span count. Factors 0, 0, 0.5, 1, 0, 0.8 followed by zeros give a span
        ' of hours 3 to 6 and a minimum of 0.
        For i As Integer = firstOccHour To lastOccHour
            If min > occDayArray(i - 1) Then min = occDayArray(i - 1)
        Next
        Return min
    End Function

    Public Function CalculateMinOccupancyFactor(ByVal occArray As Array) As Double
        If occArray Is Nothing Then Throw New ArgumentNullException("occArray")
        If Not occArray.Length = 8760 Then Throw New ArgumentException("occArray should have 8760 entries")
        If Not occArray.GetLowerBound(0) = 1 Then Throw New ArgumentException("occArray should be yearly OSG profile from TBD, which returns a 1-based array")

        Dim min As Double = [Double].MaxValue
        For i As Integer = 1 To 31
            ' Day i covers indices 24i-23 to 24i, so day 2 is 25 to 48. Only the first 31 days are
            ' scanned.
            Dim startIndex As Integer = 24 * i - 23
            Dim occDay As Double() = New Double(23) {}
            Array.Copy(occArray, startIndex, occDay, 0, 24)
            Dim minOccupancyFactorDuringOccPeriod As Double = CalculateMinOccupancyFactorDuringOccPeriodForDay(occDay)
            If minOccupancyFactorDuringOccPeriod < min Then min = minOccupancyFactorDuringOccPeriod
        Next
        ' If every scanned day was unoccupied, the sentinel is turned into 0.
        If min = Integer.MaxValue Then min = 0
        Return min
    End Function

End Module
