Option Strict On
Imports TasConv

Namespace Data.ASHRAE
    ''' <summary>
    ''' A container for a weather location and its asociated design conditions.
    ''' </summary>
    Public Class ASHRAEWeatherLocation

        'This variable holds the dictionary contaning name, value pairs for the required design condition data.
        Public DesignConditions As Dictionary(Of ASHRAEEnums.DesignConditionType, ASHRAEDesignCondition) = Nothing

        ''' <summary>
        ''' With this radius, one degree of latitude comes to about 111.19 km.
        ''' </summary>
        Private Const EarthRadius As Double = 6371 'this is the radius of the earthe in km as assumed by our ashrae reference rource.
        Private _m_TasUnitDistanceLarge As New TasConv.TasUnit

        ''' <summary>
        ''' Represents the unique WMO number of the station.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property WMONumber As Integer

        ''' <summary>
        ''' Represents the stationName of the ashrae weather location.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property StationName As String

        ''' <summary>
        ''' Represents a property of the ASHRAE weather location.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Latitude As Double

        ''' <summary>
        ''' Represents a property of the ashrae weather location.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Longitude As Double

        ''' <summary>
        ''' Represnts the elevation of the location in metres.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property ElevationFromSeaLevel As Double

        ''' <summary>
        ''' Represents the standard pressure at the location.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property StandardPressure As Double

        ''' <summary>
        ''' Represents a property of the ASHRAE_WeatherLocation.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property TimeZone As Double

        ''' <summary>
        ''' Represents a property of the ASHRAE_WeatherLocation.
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Period As String

        ''' <summary>
        ''' Represents a property of the ASHRAE_WeatherLocation.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property LastCalculatedDistanceFromLocation As Double? = Nothing

        ''' <summary>
        ''' Will create the design condition data for this weather location.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub GenerateDesignConditions(ByVal db As ASHRAEWeatherDatabaseWrapper)

            If db Is Nothing Then
                Throw New ArgumentNullException("db")
            End If

            ' Any previous dictionary is discarded, so results from earlier runs never mix with
            ' new ones.
            If Me.DesignConditions IsNot Nothing Then
                Me.DesignConditions = Nothing

            End If

            'get all ASHRAEDesignConditions from the given weather database.
            Me.DesignConditions = New Dictionary(Of ASHRAEEnums.DesignConditionType, ASHRAEDesignCondition)

            ' Every enum value is queried in turn, costing one or two database commands each.
            Dim allTypes As Array = [Enum].GetValues(GetType(ASHRAEEnums.DesignConditionType))

            For Each desCond As ASHRAEEnums.DesignConditionType In allTypes
                'there are 2 types in the enumerated list which are not provided by the database
                If (desCond = ASHRAEEnums.DesignConditionType.CustomCoolingDesignDay) Or (desCond = ASHRAEEnums.DesignConditionType.CustomHeatingDesignDay) Then
                    Continue For
                End If
                ' Nothing means this station lacks the data, so the type is left out and callers
                ' must check ContainsKey. Exceptions from the wrapper propagate and leave the
                ' dictionary partly filled.
                Dim data As ASHRAEDesignCondition = db.GetDesignDataForWeatherLocation(desCond, Me)
                If data IsNot Nothing Then
                    Me.DesignConditions.Add(desCond, data)
                End If
            Next desCond

        End Sub

        ''' <summary>
        ''' Calculates the distance in km of the given location lat and long from the lat and long of this ASHRAE weather station using the forumla 
        ''' given in ASHRAE thermodynamics handbook 2001.
        ''' </summary>
        ''' <param name="locLat"></param>
        ''' <param name="locLong"></param>
        ''' <returns>This function returns the distance between this ASHRAE weather location and the given lat and long in km.</returns>
        ''' <remarks></remarks>
        Public Function DistanceFromLocation(ByVal locLat As Double, ByVal locLong As Double) As Double
            'test if the inputs are between the correct ranges
            If locLong < -180 Or locLong > 180 Then
                Throw New ArgumentException(String.Format("The given longitude of {0} is outside of the allowable range of -180 " & _
                                                          "oE to 180 oE.", locLong))
            End If

            If locLat < -90 Or locLat > 90 Then
                Throw New ArgumentException(String.Format("The given latitude of {0} is outside of the allowable range of -90 " & _
                                                          "oN to 90 oN.", locLat))
            End If


            ' Haversine formula. Longitudes need no wrapping: 179 and -179 give a 358 degree
            ' difference, yet sin of 179 degrees equals sin of 1 degree, so the result matches a 2
            ' degree gap.
            Dim latDiff As Double = ConvertDecToRad(locLat - Me.Latitude)
            Dim longDiff As Double = ConvertDecToRad(locLong - Me.Longitude)

            Dim a As Double = Math.Sin(latDiff / 2) * Math.Sin(latDiff / 2) + Math.Cos(ConvertDecToRad(locLat)) * Math.Cos(ConvertDecToRad(Me.Latitude)) * _
                Math.Sin(longDiff / 2) * Math.Sin(longDiff / 2)
            ' Example: a 1 degree latitude difference gives c of about 0.017453 radians, so 6371 *
            ' c is about 111.19 km.
            Dim c As Double = 2 * Math.Atan2(Math.Sqrt(a), Math.Sqrt(1 - a))

            ' Cached for ToString, which adds the distance only after it has been calculated once.
            Me.LastCalculatedDistanceFromLocation = EarthRadius * c

            Return Me.LastCalculatedDistanceFromLocation.Value

        End Function

        'converts a given angle in decimal degrees to its equivalent in radians.
        Private Shared Function ConvertDecToRad(angleDeg As Double) As Double
            ConvertDecToRad = Math.PI * angleDeg / 180
        End Function

        Public Overrides Function ToString() As String

            If LastCalculatedDistanceFromLocation Is Nothing Then
                Return String.Format("{0}", Me.StationName)
            Else
                ' The display value and unit string both come from the TasUnit; the value is
                ' rounded to two decimals.
                Me._m_TasUnitDistanceLarge.SetSIVal(CDbl(Me.LastCalculatedDistanceFromLocation))
                Return String.Format("{0} ({1} {2})", Me.StationName, Math.Round(Me._m_TasUnitDistanceLarge.GetDisplayVal(), 2),
                                 Me._m_TasUnitDistanceLarge.GetUnitString())

            End If

        End Function

        ''' <summary>
        ''' Constructor for the ASHRAE_WeatherLocation class.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal wmoNo As Double, ByVal name As String, ByVal lat As Double, ByVal lon As Double, ByVal elev As Double,
                       ByVal pressure As Double, ByVal _timeZone As Double, ByVal _period As String)

            'ensure all inputs are within range before assiging.
            If wmoNo < 0 Then
                ' All range checks below use inclusive bounds. CInt later rounds a fractional WMO
                ' to the nearest integer.
                Throw New ArgumentException(String.Format("The given WMO of {0} cannot correspond to a station as it is negative.", wmoNo))
            End If

            If lon < -180 Or lon > 180 Then
                Throw New ArgumentException(String.Format("The given longitude of {0} is outside of the allowable range of -180 " & _
                                                          "oE to 180 oE.", lon))
            End If

            If lat < -90 Or lat > 90 Then
                Throw New ArgumentException(String.Format("The given latitude of {0} is outside of the allowable range of -90 " & _
                                                          "oN to 90 oN.", lat))
            End If

            If _timeZone < -12 Or _timeZone > 14 Then
                Throw New ArgumentException(String.Format("The given timezone of {0} is outside the allowable range of -12 to 14.", _timeZone))
            End If

            'assign values given to the properties of the class.
            Me.WMONumber = CInt(wmoNo)
            Me.StationName = name
            Me.Latitude = lat
            Me.Longitude = lon
            Me.ElevationFromSeaLevel = elev
            Me.StandardPressure = pressure
            Me.TimeZone = _timeZone
            Me.Period = _period

            Me._m_TasUnitDistanceLarge.Init(0, 13)

        End Sub
    End Class
End Namespace
