' Turns a zone's per-point results on the sample days into annual daylight metrics by stepping
' through the year at the wizard's interpolation interval within the start and end hours. Each
' time step is estimated by blending the two nearest sample days (getNearestSamplePoints),
' splitting radiation into direct and diffuse parts (hourly calculateResult), and blending
' adjacent hours for minutes past the hour. updateAnnualMetrics sorts each estimate into
' illuminance bands and sums daylight factor, and GetCBDMResults divides these counts by
' totalHours to give percentages per point. InterpolateValues must run before GetCBDMResults,
' because it sizes and fills the arrays that GetCBDMResults reads.
Option Strict Off
Option Explicit On
Imports TAS3D
Imports System.ComponentModel
Public Class NormalCBDMZone
    Inherits CBDMZone

    ''' <summary>
    ''' Per-point counters indexed like Diffuse: UDIs, UDIa, UDIt and UDIe count time steps in each
    ''' illuminance band, and DFa sums daylight factor.
    ''' </summary>
    Protected UDIa As Double()
    Protected UDIt As Double()
    Protected UDIe As Double()
    Protected UDIs As Double()
    Protected DFa As Double()

    Public Sub New(SampleDays As Integer())
        MyBase.New(SampleDays)
    End Sub

    Public Overrides Sub InterpolateValues()
        Dim interval = theApp.WzdData.InterpolationIntervalMinutes

        totalHours = 0

        ' UBound is the last index, so each array gets UBound + 1 slots, one per point in Diffuse.
        Dim numberOfSamples As Long = UBound(Diffuse, 1)
        ReDim UDIa(0 To numberOfSamples)
        ReDim UDIt(0 To numberOfSamples)
        ReDim UDIe(0 To numberOfSamples)
        ReDim UDIs(0 To numberOfSamples)
        ReDim DFa(0 To numberOfSamples)

        For i As Integer = 0 To CInt(numberOfSamples)
            UDIa(i) = 0
            UDIt(i) = 0
            UDIe(i) = 0
            UDIs(i) = 0
            DFa(i) = 0
        Next

        Dim args As New CalculateResultArgs(theApp.WzdData)

        ' Steps through the 525600 minutes of non-leap 2005; with a 30-minute interval that is
        ' 17520 timestamps, the last at 23:30 on 31 December.
        For t As Integer = 0 To 365 * 24 * 60 - interval Step interval
            Dim timestamp As DateTime = New DateTime(2005, 1, 1, 0, 0, 0).AddMinutes(t)

            ' Only the hour is compared with StartHour, but the full time of day with EndHour:
            ' with EndHour 18:00, 18:00 is kept and 18:30 is skipped.
            If timestamp.Hour < theApp.WzdData.StartHour.Hours OrElse New TimeSpan(timestamp.Hour, timestamp.Minute, timestamp.Second) > theApp.WzdData.EndHour Then
                Continue For
            End If
            Console.WriteLine(String.Format("Day: {0} Hour: {1} Minutes: {2}", timestamp.DayOfYear, timestamp.Hour, timestamp.Minute))
            ' Counts kept timestamps, not clock hours, so with a 30-minute interval each hour adds
            ' 2; GetCBDMResults divides by this.
            totalHours += 1

            For j As Integer = 0 To Diffuse.GetLength(0) - 1
                Dim result = calculateResult(timestamp.DayOfYear, timestamp.Hour, timestamp.Minute, j, args)
                updateAnnualMetrics(result, j, theApp.WzdData.AcceptableIlluminanceLevel,
                                    theApp.WzdData.TargetIlluminanceLevel, theApp.WzdData.ExcessiveIlluminanceLevel)
            Next
        Next
    End Sub

    ''' <summary>
    ''' One row per point: columns 0 to 2 are the coordinates and 3 to 7 are UDIa, UDIt, UDIe, UDIs
    ''' and the daylight-factor sum as percentages of totalHours.
    ''' </summary>
    Public ReadOnly Property GetCBDMResults() As Double(,)
        Get
            'fill data
            Dim resultCount As Integer = UDIa.GetLength(0) - 1
            Dim cbdmResultData(resultCount, 7) As Double
            For i As Integer = 0 To resultCount
                cbdmResultData(i, 0) = Coordinates(0)(i)
                cbdmResultData(i, 1) = Coordinates(1)(i)
                cbdmResultData(i, 2) = Coordinates(2)(i)
                ' E.g. 1200 in-band steps out of totalHours 3000 gives 40; if totalHours is zero
                ' the Double division yields NaN or infinity instead of throwing.
                cbdmResultData(i, 3) = CDbl(UDIa(i)) / totalHours * 100
                cbdmResultData(i, 4) = CDbl(UDIt(i)) / totalHours * 100
                cbdmResultData(i, 5) = CDbl(UDIe(i)) / totalHours * 100
                cbdmResultData(i, 6) = CDbl(UDIs(i)) / totalHours * 100
                cbdmResultData(i, 7) = CDbl(DFa(i)) / totalHours * 100
            Next
            Return cbdmResultData
        End Get
    End Property

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Bands overlap: with alev 100, tlev 300 and elev 2000, a lux of 500 counts in both UDIa and
    ''' UDIt, while 50 counts only in UDIs and 2500 only in UDIe.
    ''' </summary>
    Public Sub updateAnnualMetrics(result As HourlyPointResult, Point_Index As Integer, alev As Double, tlev As Double, elev As Double)
        'Accumulate annual metrics (UDI's, DF)
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
        If result.Lux < alev Then UDIs(Point_Index) += 1
        If result.Lux >= alev And result.Lux <= elev Then UDIa(Point_Index) += 1
        If result.Lux >= tlev And result.Lux <= elev Then UDIt(Point_Index) += 1
        If result.Lux > elev Then UDIe(Point_Index) += 1
        DFa(Point_Index) += result.DaylightFactor
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    End Sub

    ''' <summary>
    ''' Calculates a single point result.
    ''' </summary>
    Public Function calculateResult(day As Integer, hour As Integer, minute As Integer, Point_Index As Integer, args As CalculateResultArgs) As HourlyPointResult
        ' At minute 0 the second result is an empty HourlyPointResult, but its weight is zero, so
        ' only the current hour counts.
        Dim result0 As HourlyPointResult = calculateResult(day, hour, Point_Index, args)
        Dim result1 As HourlyPointResult = Nothing
        If minute <> 0 Then
            result1 = calculateResult(day, hour + 1, Point_Index, args)
        Else
            result1 = New HourlyPointResult
        End If

        ' E.g. minute 15 gives a ratio of 0.25, so the result is 75% of this hour's value and 25%
        ' of the next hour's.
        Dim ratio = minute / 60
        Dim Lux = result0.Lux * (1 - ratio) + result1.Lux * ratio
        Dim DF = result0.DaylightFactor * (1 - ratio) + result1.DaylightFactor * ratio
        Return New HourlyPointResult With {.Lux = Lux, .DaylightFactor = DF}
    End Function

    ''' <summary>
    ''' Builds the point's sky factor by linear blending between the two nearest sample days, then
    ''' scales it by that hour's direct and diffuse radiation from args.
    ''' </summary>
    Public Function calculateResult(day As Integer, hour As Integer, Point_Index As Integer, args As CalculateResultArgs) As HourlyPointResult
        Dim day1 As Integer
        Dim day2 As Integer
        Dim ratio As Double
        getNearestSamplePoints(day, day1, day2, ratio)
        ' Hourly index into the annual radiation arrays: day 2 at hour 9 gives 24 * 1 + 9 = 33.
        Dim hourIndex As Integer = 24 * (day - 1) + hour
        Dim directBeam As Double = 0
        Dim globalDifference As Double = 0
        directBeam = args.GlobalRadiation(hourIndex) - args.DiffuseRadiation(hourIndex)
        globalDifference = args.DiffuseRadiation(hourIndex)

        Dim k12 As Double = (1 - ratio) * getSamplePointResults(day1, hour)(Point_Index) + ratio * getSamplePointResults(day2, hour)(Point_Index)
        Dim k11 As Double = 0
        If globalDifference > 0 Then
            ' k11 weights the point's Diffuse value and 1 - k11 weights the sample-day value k12;
            ' with no diffuse radiation k11 is 1, so only Diffuse is used.
            k11 = posPart(1 - (directBeam / globalDifference) / args.peakDirDiffRatio)
        Else
            k11 = 1
        End If

        ' Lux is the radiation, converted by the MapDirect and MapDiffuse factors, times the
        ' blended factor; DF is that blended factor alone.
        Dim Lux As Double = (directBeam * args.MapDirect + globalDifference * args.MapDiffuse) * ((1 - k11) * k12 + k11 * Diffuse(Point_Index))
        Dim DF As Double = ((1 - k11) * k12 + k11 * Diffuse(Point_Index))
        Return New HourlyPointResult With {.Lux = Lux, .DaylightFactor = DF}
    End Function

    ''' <summary>
    ''' Maps any day of the year to two sample days and a weight for day2; the second half of the
    ''' year walks back through the same days, mirrored around 172.
    ''' </summary>
    Public Sub getNearestSamplePoints(dayOfYear As Integer, ByRef day1 As Integer,
                                             ByRef day2 As Integer, ByRef ratio As Double)
        If dayOfYear >= 356 And dayOfYear <= 365 Then
            day1 = 356
            day2 = 22
            ratio = (dayOfYear - 356) / 31
            Return
        End If
        If dayOfYear >= 1 And dayOfYear <= 22 Then
            day1 = 356
            day2 = 22
            ' Days 1 to 22 continue the 31-day span from 356: day 365 gives 9/31 and day 1 gives
            ' 10/31, and day 22 reaches 1, landing exactly on sample day 22.
            ratio = (dayOfYear + 9) / 31
            Return
        End If
        If dayOfYear >= 23 And dayOfYear <= 52 Then
            day1 = 22
            day2 = 52
            ratio = (dayOfYear - 22) / 30
            Return
        End If
        If dayOfYear >= 53 And dayOfYear <= 82 Then
            day1 = 52
            day2 = 82
            ratio = (dayOfYear - 52) / 30
            Return
        End If
        If dayOfYear >= 83 And dayOfYear <= 112 Then
            day1 = 82
            day2 = 112
            ratio = (dayOfYear - 82) / 30
            Return
        End If
        If dayOfYear >= 113 And dayOfYear <= 142 Then
            day1 = 112
            day2 = 142
            ratio = (dayOfYear - 112) / 30
            Return
        End If
        If dayOfYear >= 143 And dayOfYear <= 172 Then
            day1 = 142
            day2 = 172
            ratio = (dayOfYear - 142) / 30
            Return
        End If
        ' From here on day2 is the earlier sample day, so ratio moves the result back toward the
        ' spring sample days as autumn advances.
        If dayOfYear >= 173 And dayOfYear <= 202 Then
            day1 = 172
            day2 = 142
            ratio = (dayOfYear - 172) / 30
            Return
        End If
        If dayOfYear >= 203 And dayOfYear <= 232 Then
            day1 = 142
            day2 = 112
            ratio = (dayOfYear - 202) / 30
            Return
        End If
        If dayOfYear >= 233 And dayOfYear <= 262 Then
            day1 = 112
            day2 = 82
            ratio = (dayOfYear - 232) / 30
            Return
        End If
        If dayOfYear >= 263 And dayOfYear <= 292 Then
            day1 = 82
            day2 = 52
            ratio = (dayOfYear - 262) / 30
            Return
        End If
        If dayOfYear >= 293 And dayOfYear <= 322 Then
            day1 = 52
            day2 = 22
            ratio = (dayOfYear - 292) / 30
            Return
        End If
        ' This span runs over 34 days, so day 355 gives 33/34 and day 356 starts the next span at
        ' ratio 0 on the same sample day.
        If dayOfYear >= 323 And dayOfYear <= 355 Then
            day1 = 22
            day2 = 356
            ratio = (dayOfYear - 322) / 34
            Return
        End If
    End Sub

    ''' <summary>
    ''' Steps from startday by stepsize, wrapping 366 to 1 and 0 to 365, until it lands on a day in
    ''' sampleDaysArray; a start that is already a sample day comes back unchanged.
    ''' </summary>
    Private Function dayWalk(startday As Integer, stepsize As Integer) As Integer
        Dim day = startday
        While Not sampleDaysArray.Contains(day)
            day += stepsize
            If day > 365 Then day = 1
            If day < 1 Then day = 365
        End While
        Return day
    End Function

    ''' <summary>
    ''' Counts the steps of size stepsize, with the same wrap at the year ends, needed to get from
    ''' startday to endday; equal days give 0.
    ''' </summary>
    Private Function countSteps(startday As Integer, stepsize As Integer, endday As Integer) As Integer
        Dim day = startday
        Dim i = 0
        While Not day = endday
            day = day + stepsize
            i += 1
            If day > 365 Then day = 1
            If day < 1 Then day = 365
        End While
        Return i
    End Function

End Class
