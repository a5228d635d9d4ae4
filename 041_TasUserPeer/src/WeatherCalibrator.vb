''' <summary>
''' Fits annual hourly solar data to calibration curves to find one direct and one diffuse scale
''' factor. CalculateCalibration keeps the hours whose direct-to-diffuse ratio falls in a band. For
''' each series it then searches for the multiplier that brings the per-bin maxima closest to the
''' matching calibration line. Each candidate multiplier passes through scaling, 400-hour binning,
''' taking each bin's maximum and interpolating the calibration line, ending as an average absolute
''' distance. Instances come only from CreateInstance, which stores the two calibration arrays and
''' two solar arrays that every later call reads.
''' </summary>
Public Class WeatherCalibrator
    Private CalibraationDataDirect() As CaliItem
    Private CalibraationDataDiffuse() As CaliItem
    ''' <summary>
    ''' GetWeather reads indices 1 through 8760 of this array and of solarDiffuse, so each needs at
    ''' least 8761 elements.
    ''' </summary>
    Private solarGlobal As Array ' 0-based hour
    Private solarDiffuse As Array ' 0-based hour

    Private Sub New()

    End Sub
    Public Shared Function CreateInstance(CalibrationLineDirect() As CaliItem, CalibrationLineDiffuse() As CaliItem, solarGlobal As Array, solarDiffuse As Array) As WeatherCalibrator

        Dim toReturn As New WeatherCalibrator
        toReturn.CalibraationDataDirect = CalibrationLineDirect
        toReturn.CalibraationDataDiffuse = CalibrationLineDiffuse
        toReturn.solarGlobal = solarGlobal
        toReturn.solarDiffuse = solarDiffuse

        Return toReturn
    End Function

    Private _SunniniessField As Double = 2
    Public Property Sunniness As Double
        Get
            Return _SunniniessField
        End Get

        Set(value As Double)
            _SunniniessField = value
        End Set
    End Property
    Private _maxDirDiffRatioField As Double = 4
    Public Property MaxDirDiffRatio As Double
        Get
            Return _maxDirDiffRatioField
        End Get

        Set(value As Double)
            _maxDirDiffRatioField = value
        End Set
    End Property
    Private _minDirDiffRatioField As Double = 2
    Public Property MinDirDiffRatio As Double
        Get
            Return _minDirDiffRatioField
        End Get

        Set(value As Double)
            _minDirDiffRatioField = value
        End Set
    End Property


    ''' <summary>
    ''' Both results are Doubles stored in Integer fields, so Visual Basic rounds them to the
    ''' nearest whole number, with halves going to even.
    ''' </summary>
    Public Function CalculateCalibration() As WeatherMaps

        Dim dirWeather As List(Of CaliItem) = GetWeather(True)
        Dim diffWeather As List(Of CaliItem) = GetWeather(False)

        Dim toReturn As New WeatherMaps()
        toReturn.Direct = CalculateCalibration(dirWeather, CalibraationDataDirect)
        toReturn.Diffuse = CalculateCalibration(diffWeather, CalibraationDataDiffuse)

        Return toReturn

    End Function

    ''' <summary>
    ''' Each pass halves [lbound, ubound] by comparing the average distance just below and just
    ''' above the midpoint and keeping the lower side; this finds the minimum only if the distance
    ''' has a single valley between 1 and 10000. A width of 9999 needs 16 passes (9999 / 2^16 ≈
    ''' 0.15), and the last midpoint is returned.
    ''' </summary>
    Private Function CalculateCalibration(weather As List(Of CaliItem), caliData() As CaliItem) As Double
        'Iterate over the map (in percent)
        'Divide the range by 2, do it until range < 0.25. Yield value

        Dim ubound As Double = 10000
        Dim lbound As Double = 1

        Dim mid As Double

        While (Math.Abs(ubound - lbound) > 0.25)
            mid = (ubound + lbound) / 2

            Dim distLeft As Double = MapAndCalcAvDistanceToLine(mid - 0.25, weather, caliData)
            Dim distRight As Double = MapAndCalcAvDistanceToLine(mid + 0.25, weather, caliData)

            ' Equal distances move lbound up, so ties keep the right half.
            If distLeft < distRight Then
                ubound = mid
            Else
                lbound = mid
            End If
        End While

        Return mid

    End Function

    Private Function MapAndCalcAvDistanceToLine(map As Double, weather As List(Of CaliItem), caliData() As CaliItem) As Double
        Dim mappedWeather As New List(Of CaliItem)

        For Each item As CaliItem In weather
            mappedWeather.Add(New CaliItem(item.Hour, item.luxValue * map))
        Next

        ' 8760 / 400 = 21.9 rounds to 22 bins; the last one covers hours 8400 to 8760.
        Dim binnedWeather() As List(Of CaliItem) = SplitWeatherDataIntoBins(mappedWeather, New TimeSpan(400, 0, 0))
        Dim binMaxWeather() As CaliItem = FindMaxInBinnedData(binnedWeather)
        Dim dist As Double() = CalculateDistancesToLine(binMaxWeather, caliData)

        ' A bin with no qualifying hour has no maximum, and CalculateDistancesToLine leaves 0 for
        ' it, so empty bins lower the average rather than being skipped.
        Return dist.Average(Function(x) Math.Abs(x))
    End Function

    Private Function GetWeather(IsDirect As Boolean) As List(Of CaliItem)
        'select weather items that are facing the sun
        Dim toReturn As New List(Of CaliItem)


        For hour As Integer = 1 To 8760
            Dim dirDiffRatio As Double = (solarGlobal.GetValue(hour) - solarDiffuse.GetValue(hour)) / solarDiffuse.GetValue(hour)

            ' With the defaults (min 2, max 4), an hour is kept when 2 < ratio < 5.28. For
            ' example, global 600 and diffuse 100 give a ratio of 5, so the direct item gets 500
            ' and the diffuse item 100.
            If dirDiffRatio > MinDirDiffRatio And dirDiffRatio < MaxDirDiffRatio * 1.32 Then
                If IsDirect Then
                    toReturn.Add(New CaliItem(hour, solarGlobal(hour) - solarDiffuse(hour)))
                Else
                    toReturn.Add(New CaliItem(hour, solarDiffuse(hour)))
                End If

            End If

        Next


        Return toReturn
    End Function

    Private Function SplitWeatherDataIntoBins(weather As List(Of CaliItem), BinSize As TimeSpan) As List(Of CaliItem)()
        Dim msmonth As New TimeSpan(8760, 0, 0)
        Dim binCount As Integer = Math.Round(msmonth.TotalMilliseconds / BinSize.TotalMilliseconds, 0)
        Dim bins(binCount - 1) As List(Of CaliItem)
        For i As Integer = 0 To binCount - 1
            bins(i) = New List(Of CaliItem)
        Next

        For Each item As CaliItem In weather
            ' Hour 8760 gives Floor(21.9) = 21, the last bin; the Double is converted to an
            ' Integer index.
            Dim dHourCount As Double = Math.Floor(item.Hour / BinSize.TotalHours)
            bins(dHourCount).Add(item)
        Next

        Return bins
    End Function

    Private Function FindMaxInBinnedData(BinnedData() As List(Of CaliItem)) As CaliItem()
        Dim binCount As Integer = BinnedData.Length
        Dim bins(binCount - 1) As CaliItem

        For i As Integer = 0 To binCount - 1
            If BinnedData(i).Count <> 0 Then
                ' Sorting descending and taking the first gives the bin's largest lux. The
                ' ordering is stable, so among equal values the earliest-listed item wins.
                bins(i) = (From x As CaliItem In BinnedData(i) Order By x.luxValue Descending).First()
            End If
        Next

        Return bins
    End Function

    ''' <summary>
    ''' Finds the calibration entry at Floor((hour + 12) / spacing) and the one after it, wrapping
    ''' to entry 0 past the end. It interpolates the line linearly between them at the item's hour
    ''' and returns the absolute gap to the item's lux.
    ''' </summary>
    Private Function CalculateDistanceToLine(item As CaliItem, calidata() As CaliItem)
        '1. Find the 2 caliItems that this item falls between
        Dim index As Integer = Math.Floor((item.Hour + 12) / CalibrationSpacingInHours)

        If index > calidata.Count - 1 Then index = 0

        Dim x0 = calidata(index).Hour
        Dim x1 = calidata(If(index + 1 >= calidata.Length, 0, index + 1)).Hour

        Dim y0 = calidata(index).luxValue
        Dim y1 = calidata(If(index + 1 >= calidata.Length, 0, index + 1)).luxValue

        ' Example: x0 = 0, y0 = 1000, x1 = 730, y1 = 2000 and x = 365 give t = 0.5 and yResult =
        ' 1500, so an item lux of 1800 returns 300.
        Dim x = item.Hour

        'http://www.mathopenref.com/coordintercept.html
        Dim yResult As Double = y0 * (1 - (x - x0) / (x1 - x0)) + y1 * ((x - x0) / (x1 - x0))

        ' When x1 equals x0 the division gives NaN, and with a debugger attached execution pauses
        ' here.
        If Debugger.IsAttached Then
            If [Double].IsNaN(yResult) Then
                Debugger.Break()
            End If
        End If
        Return Math.Abs(yResult - item.luxValue)
    End Function

    ''' <summary>
    ''' Taken from the direct calibration data only, yet also used for the diffuse data; it needs at
    ''' least two direct entries.
    ''' </summary>
    Private ReadOnly Property CalibrationSpacingInHours() As Integer
        Get
            Return CalibraationDataDirect(1).Hour - CalibraationDataDirect(0).Hour
        End Get
    End Property

    Private Function CalculateDistancesToLine(weather_data() As CaliItem, calidata() As CaliItem) As Double()

        Dim toReturn(weather_data.Length - 1) As Double

        For cnt As Integer = 0 To weather_data.Length - 1
            Dim item As CaliItem = weather_data(cnt)
            ' Nothing entries, which come from empty bins, keep the array's default of 0.
            If item IsNot Nothing Then
                toReturn(cnt) = CalculateDistanceToLine(item, calidata)
            End If
        Next

        Return toReturn
    End Function

    ''' <summary>
    ''' Sample standard deviation with an n − 1 divisor; one element gives 0/0 = NaN, and an empty
    ''' array makes Average throw.
    ''' </summary>
    Private Function CalculateStdDev(arr() As Double) As Double
        Dim mean As Double = arr.Average
        Dim sum As Double
        For i As Integer = 0 To arr.Length - 1
            sum += (arr(i) - mean) ^ 2
        Next

        Return Math.Sqrt(sum / (arr.Length - 1))


    End Function

End Class
