' Wraps an ASHRAE station database stored as a SQLite file and builds station and design-condition
' objects from it. The constructor opens one connection that every query reuses until Dispose
' closes it. GetNearestDataLocations turns a site position and a half-width in degrees into a
' latitude/longitude box, splits the box at the date line and the poles, and returns the stations
' found, keyed by WMO number. GetDesignDataForWeatherLocation first settles the month. It then
' asks GetSQLColumnString, which calls GetSQLMonthString, for the columns to read, runs one query
' by WMO, and parses the cells into a heating or cooling design condition. Cells that fail to
' parse give Nothing, and types with no column list throw.
Option Strict On
Imports System.Data.SQLite

Namespace Data.ASHRAE
    ''' <summary>
    ''' A class used to interface with the weater values from the provided ASHRAE database.
    ''' </summary>
    Public Class ASHRAEWeatherDatabaseWrapper
        Implements IDisposable

        ''' <summary>
        ''' Opened in the constructor and shared by every query method. Each query creates its own
        ''' command and reader and closes both in a Finally block, but the connection stays open
        ''' until Dispose. After Dispose it is Nothing, so a later query fails at CreateCommand.
        ''' </summary>
        Private connection As SQLiteConnection

        ''' <summary>
        ''' Returns a dictionary with the keys being the location WMO, with each key value pair corresponding to a 
        ''' ASHRAE_weatherLocation object. The ASHRAE_WeatherLocations returned are the nearest available weather stations to the current site
        ''' lat and long that fall within the given range.
        ''' </summary>
        ''' <param name="currentSiteLat">The latitude of the current site location.</param>
        ''' <param name="currentSiteLong">The longitude of the current site location.</param>
        ''' <param name="range">The side length of the surrounding box to be searched for the returned ASHRAE weather stations, represent drawing a square box on the map centered on the
        ''' currnet site location of side length, 2r.</param>
        ''' <returns></returns>
        Public Function GetNearestDataLocations(ByVal currentSiteLat As Double, ByVal currentSiteLong As Double,
                                           ByVal range As Double) As Dictionary(Of Integer, ASHRAEWeatherLocation)
            'An exception testing region to ensure that the given values are valid
            If currentSiteLong < -180 Or currentSiteLong > 180 Then
                ' The bounds are inclusive, so -180 and 180 are both accepted. Only values beyond
                ' them throw, before any command is created.
                Throw New ArgumentException(String.Format("The given longitude of {0} is outside of the allowable range of -180 " & _
                                                          "oE to 180 oE.", currentSiteLong))
            End If

            ' A site at exactly 90 or -90 passes this check. With any positive range its box then
            ' crosses a pole and is handled by the pole branches below.
            If currentSiteLat < -90 Or currentSiteLat > 90 Then
                Throw New ArgumentException(String.Format("The given latitude of {0} is outside of the allowable range of -90 " & _
                                                          "oN to 90 oN.", currentSiteLat))
            End If

            ' The range is added directly to degrees of latitude and longitude, so it is a
            ' half-width in degrees, not a distance in km. Zero or a negative value would give an
            ' empty or inverted box, so it is rejected here.
            If range <= 0 Then
                Throw New ArgumentException("The range must be greater than zero.")
            End If

            Dim searcher As SQLiteCommand
            Dim reader As SQLiteDataReader

            'These values are required to continuously monitor the search range near the date line and poles. The values must be between -90 and 90 or -180 and 180 (increasing
            'North to South, and West to East).
            Dim latA As Double = currentSiteLat - range
            ' Example: a site at latitude 51.5, longitude -0.1 with range 2 gives latA 49.5, latB
            ' 53.5, longA -2.1 and longB 1.9. Both values fall inside the first branch of each If
            ' chain below.
            Dim latB As Double = currentSiteLat + range
            Dim longA As Double = currentSiteLong - range
            Dim longB As Double = currentSiteLong + range

            'Construct the query so that it will get data nearest to the currentSiteLat and currentSiteLong returning those that lie within the given
            'range 2*r. If the start of the search criteria is smaller than -90 then it is accounted for after the end of the search activity to search the opposite direction from 90.
            searcher = connection.CreateCommand()

            ' Exactly one branch of each If chain below fills each string. Each branch adds only
            ' the parameters its own string names, so no parameter is added without being used.
            Dim LongCritS As String = "" 'longitude search criteria string
            Dim LatCritS As String = "" 'latitute search criteria string

            'take into account international date line, consider the 4 possibilities:
            ' 1.    range contained completely within -180 oE and 180 oE: longA >= -180 and longB <= 180.
            ' 2.    range points outside at west, so longA < -180 and so longB <= 180, represented by
            '               (-180 oE < long < longB) or (longA_normalised < long < 180 oE).
            ' 4.    range points outside at east, so longA >= -180 and so longB > 180. represeted by
            '               (-180 oE < long < longB_normalised) or (longA < long < 180.)
            ' 3.    range points are outside both at east and west, longA < -180 and longB > 180.
            '               represented by (-180 < long < longB_normalised) or (longA_normalised < long < 180).

            If longA >= -180 And longB <= 180 Then
                'range is contained completely withing -180 and 180, set ineqaulity for the search critera to reflect so.
                LongCritS = "lon BETWEEN @longA AND @longB"
                ' Parameters are attached to the command by name before CommandText is set at the
                ' end. Binding happens only when the command runs, so this order works.
                searcher.Parameters.AddWithValue("@longA", longA)
                searcher.Parameters.AddWithValue("@longB", longB)
            ElseIf longA < -180 And longB <= 180 Then
                'range points outside near to -180 oE
                LongCritS = "( lon >= -180 AND lon <= @longB) OR (lon >= @longANorm AND lon <= 180)"
                ' Example: longitude -175 with range 10 gives longA -185 and longB -165, so
                ' @longANorm is 175. The match is then -180..-165 or 175..180, which is the box
                ' wrapped across the date line.
                searcher.Parameters.AddWithValue("@longB", longB)
                searcher.Parameters.AddWithValue("@longANorm", longA + 360)
            ElseIf longA >= -180 And longB > 180 Then
                'range points outside near to 180 oE
                LongCritS = "( lon >= -180 and lon <= @longBNorm) OR ( lon >= @longA AND lon <= 180)"
                ' Example: longitude 175 with range 10 gives longA 165 and longB 185, so
                ' @longBNorm is -175. The match is then -180..-175 or 165..180.
                searcher.Parameters.AddWithValue("@longBNorm", longB - 360)
                searcher.Parameters.AddWithValue("@longA", longA)
            Else
                'range contains the 180oE line
                LongCritS = "(( lon >= -180 AND lon <= @longB) OR (lon >= @longANorm AND lon <= 180)) AND " & _
                            "(( lon >= -180 and lon <= @longBNorm) OR ( lon >= @longA AND lon <= 180))"
                ' Example: longitude 0 with range 200 gives longA -200 and longB 200, @longANorm
                ' 160 and @longBNorm -160. Each bracketed half then covers -180..180 on its own,
                ' so every longitude matches.
                searcher.Parameters.AddWithValue("@longB", longB)
                searcher.Parameters.AddWithValue("@longANorm", longA + 360)
                searcher.Parameters.AddWithValue("@longBNorm", longB - 360)
                searcher.Parameters.AddWithValue("@longA", longA)
            End If

            'take into account poles, consider the 4 possibilities:
            ' 1.    range contained completely within -90 and 90 latA >= -90 and latB <= 90.
            ' 2.    range points outside at south, so latA < -90 and so latB <= 90, represented by
            '               (-90 <= lat <= latB) or (-90 oI <= lat <= latA_normalised).
            ' 4.    range points outside at north, so latA >= -90 and so latB > 90. represented by
            '               (latB_normalised <= lat <= 90 oI) or (latA <= lat <= 90 oI.)
            ' 3.    range points are outside both at north (N) and south (S), latA < -90 and latB > 90.
            '               represented by (90 N <= lat <= latB_normalised) or (latA_normalised <= lat <= 90 N).

            If latA >= -90 And latB <= 90 Then
                'range is contained completely withing -90 and 90, set ineqaulity for the search critera to reflect so.
                LatCritS = "lat BETWEEN @latA AND @latB"
                ' BETWEEN is inclusive, so stations exactly on latA or latB are returned, the same
                ' as the >= and <= tests in the other branches.
                searcher.Parameters.AddWithValue("@latA", latA)
                searcher.Parameters.AddWithValue("@latB", latB)
            ElseIf latA < -90 And latB <= 90 Then
                'range points outside near to -90 oI
                LatCritS = "(lat >= -90 AND lat <= @latB) OR (lat >= -90 AND lat <= @latANorm)"
                searcher.Parameters.AddWithValue("@latB", latB)
                ' Example: latitude -85 with range 10 gives latA -95 and latB -75, so @latANorm is
                ' -85. The match is then -90..-75 or -90..-85.
                searcher.Parameters.AddWithValue("@latANorm", -180 - latA)
            ElseIf latA >= -90 And latB > 90 Then
                'range points outside near to 90 oI
                LatCritS = "(lat >= @latBNorm and lat <= 90) OR (lat >= @latA AND lat <= 90)"
                ' Example: latitude 85 with range 10 gives latB 95, so @latBNorm is 85. The match
                ' is then 85..90 or 75..90.
                searcher.Parameters.AddWithValue("@latBNorm", 180 - latB)
                searcher.Parameters.AddWithValue("@latA", latA)
            Else
                'range contains the 90oI line, i.e contains the poles.
                LatCritS = "((lat >= -90 AND lat <= @latB) OR (lat >= @latANorm AND lat <= 90)) AND " & _
                           "((lat >= -90 and lat <= @latBNorm) OR (lat >= @latA AND lat <= 90))"
                ' Example: latitude 0 with range 100 gives latA -100 and latB 100, @latANorm 80
                ' and @latBNorm -80. Both bracketed halves then cover -90..90, so every latitude
                ' matches.
                searcher.Parameters.AddWithValue("@latB", latB)
                searcher.Parameters.AddWithValue("@latANorm", latA + 180)
                searcher.Parameters.AddWithValue("@latBNorm", latB - 180)
                searcher.Parameters.AddWithValue("@latA", latA)
            End If

            ' The column order fixes the reader indices used below: 0 WMO, 1 station name, 2 lat,
            ' 3 lon, 4 elevation, 5 standard pressure, 6 time zone offset, 7 period. Each criteria
            ' string is wrapped in its own parentheses so its internal ORs cannot bind across the
            ' And.
            Dim newQuery As String = "SELECT ""WMO"" , ""Station_Name"", ""Lat"" , ""Lon"" , ""Elev"" , ""StdP"" , ""TZ_Offset"" , ""Period""  " & _
                                                                          String.Format("FROM weatherdata2017 WHERE ({0}) And ({1})", LongCritS, LatCritS)

            ' Only the branch-chosen criteria text is formatted into the SQL. All the numbers go
            ' in through the parameters added above.
            searcher.CommandText = newQuery

            ' The reader streams rows from the shared connection and keeps it busy until it is
            ' closed in the Finally below.
            reader = searcher.ExecuteReader()

            'create a dictionary to store the key value pairs that will contain the WMO in the ASHRAE database as the key and the created ASHRAE_WeatherLocation object as the values.
            Dim locOut As New Dictionary(Of Integer, ASHRAEWeatherLocation)

            Try
            While reader.Read()
                ' The WMO is read as Int32 and widened to Double for the constructor, which
                ' converts it back with CInt. The constructor throws on a negative WMO, a latitude
                ' or longitude out of range, or a time zone outside -12..14. Such an exception
                ' leaves this method after the Finally has closed the reader.
                Dim nearestLocation As New ASHRAEWeatherLocation(CDbl(reader.GetInt32(0)), (CStr(reader.GetString(1))), (CDbl(reader.GetDouble(2))), _
                                                           (CDbl(reader.GetDouble(3))), (CDbl(reader.GetDouble(4))), (CDbl(reader.GetDouble(5))), _
                                                           (CDbl(reader.GetDouble(6))), (CStr(reader.GetString(7))))

                ' If the table holds several rows with the same WMO, the first row read is kept
                ' and later ones are ignored, so each station appears once. The key written,
                ' reader.GetInt32(0), equals WMONumber after the Double round trip.
                If Not locOut.ContainsKey(nearestLocation.WMONumber) Then locOut.Add(reader.GetInt32(0), nearestLocation)
            End While
            Finally
                ' These run on normal exit and when building a location throws. They free the
                ' reader and command but leave the shared connection open for later calls.
                reader.Close()
                searcher.Dispose()
            End Try

            ' An empty dictionary means no station fell inside the box. No distance is computed or
            ' sorted here; DistanceFromLocation on each location can be used for that.
            Return locOut

        End Function

        ''' <summary>
        ''' Builds one design condition for one station and one condition type by reading a single
        ''' row selected by WMO. It returns Nothing when a needed cell does not parse. It throws
        ''' NotImplementedException for types with no column list, and ArgumentException when the
        ''' month ends up outside 1..12.
        ''' </summary>
        Public Function GetDesignDataForWeatherLocation(ByVal DesignDayType As ASHRAEEnums.DesignConditionType, ByVal weatherLocation As ASHRAEWeatherLocation) As ASHRAEDesignCondition

            ' Checked first because WMONumber is needed by both queries below.
            If weatherLocation Is Nothing Then
                Throw New ArgumentNullException("weatherLocation")
            End If

            ' Stays Nothing if the main query returns no row for this WMO, and that Nothing is
            ' what the method returns.
            Dim output As ASHRAEDesignCondition = Nothing

            'Calculate the month value from the given ASHRAEDesignDayType

            Dim monthValue As Integer = ASHRAEEnums.GetMonthIntFromEnum(DesignDayType)

            ' monthValue sets the month suffix on the range and optical-depth column names and the
            ' month handed to the cooling condition. A zero therefore has to be replaced before
            ' GetSQLColumnString is called.
            If monthValue = 0 Then
                'a monthValue of zero relates to the annual design condition types
                Select Case DesignDayType
                    Case ASHRAEEnums.DesignConditionType.AnnualCoolingDB0p4, ASHRAEEnums.DesignConditionType.AnnualCoolingDB1, ASHRAEEnums.DesignConditionType.AnnualCoolingDB2,
                         ASHRAEEnums.DesignConditionType.AnnualCoolingWB0p4, ASHRAEEnums.DesignConditionType.AnnualCoolingWB1, ASHRAEEnums.DesignConditionType.AnnualCoolingWB2
                        'get the hottest month due to the fact that all the types above do not have specified months.
                        Dim months As SQLiteCommand = connection.CreateCommand()
                        ' The annual cooling types have no month of their own, so the station's
                        ' hottest month stands in for it. That month then selects the monthly
                        ' range and tau columns.
                        months.CommandText = "SELECT ""Hottest_Month"" FROM weatherdata2017 WHERE WMO = @wmo"
                        months.Parameters.AddWithValue("@wmo", weatherLocation.WMONumber)
                        Dim secondReader As SQLiteDataReader = months.ExecuteReader()
                        Try
                        While secondReader.Read()
                            ' A cell that is not integer text makes the whole method return
                            ' Nothing, and the Finally still closes this reader. With several
                            ' rows, the last one parsed wins. With no row, monthValue stays 0 and
                            ' GetSQLMonthString later throws ArgumentException.
                            If Integer.TryParse(secondReader.GetString(0), monthValue) = False Then
                                Return Nothing
                            End If
                        End While
                        Finally
                            secondReader.Close()
                            months.Dispose()
                        End Try

                    ' Only the heating types reach here. Month 1 is set only so that
                    ' GetSQLMonthString returns; the heating column lists never use the month
                    ' suffix. The heating condition takes its month from the Coldest_Month column
                    ' instead.
                    Case Else : monthValue = 1
                End Select
            End If

            '--now change the Month into the 3 letter String -----------------------------------------------------------------------------------------
            Dim tableColumnString As String = Me.GetSQLColumnString(DesignDayType, monthValue)

            Dim searcher As SQLiteCommand
            Dim reader As SQLiteDataReader

            searcher = connection.CreateCommand()
            ' Column names cannot be bound as SQL parameters, so they are formatted into the text.
            ' tableColumnString is built only from constant strings chosen by the enum and the
            ' month. The WMO value goes in as a parameter.
            searcher.CommandText = String.Format("SELECT {0} FROM weatherdata2017 WHERE WMO = @wmo", tableColumnString)
            searcher.Parameters.AddWithValue("@wmo", weatherLocation.WMONumber)
            reader = searcher.ExecuteReader()

            Try
            ' One row is expected per WMO. If there are several, output holds the condition from
            ' the last one. If there are none, the loop body never runs and output stays Nothing.
            While reader.Read()
                Select Case DesignDayType
                    Case ASHRAEEnums.DesignConditionType.AnnualHeatingDB99p6, ASHRAEEnums.DesignConditionType.AnnualHeatingDB99
                        Dim DBT As Integer
                        Dim DBT99, MCWS, PCWD As Double

                        ' Cell order follows the heating column list: 0 Coldest_Month (parsed as
                        ' Integer and used as the Month), 1 design dry bulb, 2 coincident wind
                        ' speed, 3 coincident wind direction. AndAlso stops at the first cell that
                        ' fails.
                        If Integer.TryParse(reader.GetString(0), DBT) = True AndAlso Double.TryParse(reader.GetString(1), DBT99) = True AndAlso
                        Double.TryParse(reader.GetString(2), MCWS) = True AndAlso Double.TryParse(reader.GetString(3), PCWD) Then

                            ' CType from Double to Integer rounds to the nearest integer, with
                            ' halves going to the even neighbour. For example, 202.5 becomes 202
                            ' and 203.5 becomes 204.
                            output = New ASHRAEHeatingDesignCondition(DesignDayType, DBT, DBT99, MCWS, CType(PCWD, Integer))
                        Else
                            ' Returning from inside the Try still runs the Finally, so the reader
                            ' and command are released on this early exit too.
                            Return Nothing
                        End If

                    Case ASHRAEEnums.DesignConditionType.AnnualCoolingDB0p4, ASHRAEEnums.DesignConditionType.AnnualCoolingDB1, ASHRAEEnums.DesignConditionType.AnnualCoolingDB2,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Jan,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Feb,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Mar,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Apr,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4May, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2May, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5May, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10May,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Jun,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Jul,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Aug,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Sep,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Oct,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Nov,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Dec, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Dec, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Dec, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Dec

                        Dim DBT, WBT, MeanDailyDBTR, MeanDailyWBTR, TauB, TauD, MCWSPC, PCWDSPC As Double
                        ' Cells 0 to 7 follow the dry-bulb column lists built in
                        ' GetSQLColumnString: design dry bulb, coincident wet bulb, dry-bulb
                        ' range, wet-bulb range, taub, taud, wind speed, wind direction. Every one
                        ' of the eight must parse or the method returns Nothing.
                        If Double.TryParse(reader.GetString(0), DBT) = True AndAlso Double.TryParse(reader.GetString(1), WBT) = True AndAlso
                        Double.TryParse(reader.GetString(2), MeanDailyDBTR) = True AndAlso Double.TryParse(reader.GetString(3), MeanDailyWBTR) = True AndAlso
                        Double.TryParse(reader.GetString(4), TauB) = True AndAlso Double.TryParse(reader.GetString(5), TauD) = True AndAlso
                        Double.TryParse(reader.GetString(6), MCWSPC) = True AndAlso Double.TryParse(reader.GetString(7), PCWDSPC) Then

                            ' conArgs carries the temperatures, daily ranges and optical depths.
                            ' Wind speed, wind direction, month and station are passed to the
                            ' constructor separately.
                            Dim conArgs As New ASHRAECoolingDesignConditionConArgs()
                            conArgs.dryBulb = DBT
                            conArgs.wetbulb = WBT
                            conArgs.MeanCoincidentDryBulbRange = MeanDailyDBTR
                            conArgs.MeanCoincidentWetBulbRange = MeanDailyWBTR
                            conArgs.tauB = TauB
                            conArgs.tauD = TauD

                            ' For annual types monthValue here is the hottest month read earlier.
                            ' For monthly types it is the value GetMonthIntFromEnum returned. The
                            ' wind direction stays a Double in this path, unlike the heating path.
                            output = New ASHRAECoolingDesignCondition(DesignDayType, monthValue, MCWSPC, PCWDSPC, weatherLocation, conArgs)
                        Else
                            Return Nothing
                        End If

                    Case ASHRAEEnums.DesignConditionType.AnnualCoolingWB0p4, ASHRAEEnums.DesignConditionType.AnnualCoolingWB1, ASHRAEEnums.DesignConditionType.AnnualCoolingWB2,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Jan,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Feb,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Mar,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Apr,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4May, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2May, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5May, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10May,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Jun,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Jul,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Aug,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Sep,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Oct,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Nov,
                         ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Dec, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Dec, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Dec, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Dec
                        'the dryBulb, wetBulb, dbtSpr, wbtSpr are interchanged becuase the design conditions are reported in order of enthaply not dry bulb.


                        Dim DBT, WBT, MeanDailyDBTR, MeanDailyWBTR, TauB, TauD, MCWSPC, PCWDSPC As Double
                        ' WBT is read from cell 0 and DBT from cell 1, the reverse of the dry-bulb
                        ' branch, because GetSQLColumnString lists the design wet bulb first for
                        ' these types. Changing one of the two orders without the other would swap
                        ' the temperatures in the result.
                        If Double.TryParse(reader.GetString(0), WBT) = True AndAlso Double.TryParse(reader.GetString(1), DBT) = True AndAlso
                        Double.TryParse(reader.GetString(2), MeanDailyDBTR) = True AndAlso Double.TryParse(reader.GetString(3), MeanDailyWBTR) = True AndAlso
                        Double.TryParse(reader.GetString(4), TauB) = True AndAlso Double.TryParse(reader.GetString(5), TauD) = True AndAlso
                        Double.TryParse(reader.GetString(6), MCWSPC) = True AndAlso Double.TryParse(reader.GetString(7), PCWDSPC) Then

                            Dim conArgs As New ASHRAECoolingDesignConditionConArgs()
                            conArgs.dryBulb = DBT
                            conArgs.wetbulb = WBT
                            conArgs.MeanCoincidentDryBulbRange = MeanDailyDBTR
                            conArgs.MeanCoincidentWetBulbRange = MeanDailyWBTR
                            conArgs.tauB = TauB
                            conArgs.tauD = TauD

                            ' Uses the same constructor as the dry-bulb branch. DesignDayType is
                            ' what tells the two kinds apart afterwards.
                            output = New ASHRAECoolingDesignCondition(DesignDayType, monthValue, MCWSPC, PCWDSPC, weatherLocation, conArgs)

                        Else
                            Return Nothing
                        End If

                    ' GetSQLColumnString throws for any type it has no column list for before this
                    ' query runs, so unsupported types normally fail there first.
                    Case Else : Throw New NotImplementedException("No data Is currently returned for this design condition type.")

                End Select

            End While
            Finally
                ' Runs on normal exit, on every Return Nothing above, and when a constructor or
                ' the NotImplementedException throws.
                reader.Close()
                searcher.Dispose()
            End Try


            ' Nothing here means the WMO matched no row.
            Return output

        End Function

        ''' <summary>
        ''' Builds the quoted column list for the main query in two passes. The first pass picks the
        ''' percentage label from the type; the second picks the column template and fills in the
        ''' label and the month suffix. The list order is the cell order that
        ''' GetDesignDataForWeatherLocation reads.
        ''' </summary>
        Private Function GetSQLColumnString(ByVal DesignDayType As ASHRAEEnums.DesignConditionType, ByVal month As Integer) As String
            Dim output As String = ""
            ' Despite its name, this holds the percentage label for every cooling type ("0.4",
            ' "1", "2", "5" or "10"). It stays empty for the heating types, whose column names do
            ' not use it.
            Dim cooling0p4 As String = ""

            ' Called before any type is checked, so month must be 1..12 for every type, heating
            ' included. That is why the heating path sets month 1.
            Dim shortType As String = GetSQLMonthString(month)

            Select Case DesignDayType
                Case ASHRAEEnums.DesignConditionType.AnnualCoolingDB0p4, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Feb,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4May,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Aug,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Nov,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Dec,
                     ASHRAEEnums.DesignConditionType.AnnualCoolingWB0p4, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Feb,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4May,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Aug,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Nov,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Dec
                    cooling0p4 = "0.4"
                ' Only the annual types carry a 1% level. The monthly types come in 0.4, 2, 5 and
                ' 10.
                Case ASHRAEEnums.DesignConditionType.AnnualCoolingWB1, ASHRAEEnums.DesignConditionType.AnnualCoolingDB1
                    cooling0p4 = "1"
                Case ASHRAEEnums.DesignConditionType.AnnualCoolingDB2, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Feb,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2May,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Aug,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Nov,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Dec,
                     ASHRAEEnums.DesignConditionType.AnnualCoolingWB2, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Feb,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2May,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Aug,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Nov,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Dec
                    cooling0p4 = "2"
                Case ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Mar,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5May, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Jun,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Sep,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Dec,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Mar,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5May, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Jun,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Sep,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Dec
                    cooling0p4 = "5"
                Case ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Mar,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10May, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Jun,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Sep,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Dec,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Mar,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10May, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Jun,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Sep,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Dec
                    ' The 5% and 10% levels exist only for the monthly types.
                    cooling0p4 = "10"

            End Select

            Select Case DesignDayType
                Case ASHRAEEnums.DesignConditionType.AnnualHeatingDB99p6
                    ' Four columns, read by index 0..3 as coldest month, design dry bulb,
                    ' coincident wind speed and coincident wind direction.
                    output = " ""Coldest_Month"" , ""Annual_Heating_DB_99.6%"" , ""Annual_MCWS_to_99.6%_DB"", ""Annual_PCWD_to_99.6%_DB"" "
                Case ASHRAEEnums.DesignConditionType.AnnualHeatingDB99

                    ' The 99.0% type takes its dry bulb from the 99.0% column and its wind speed
                    ' and direction from the same 99.6% columns as AnnualHeatingDB99p6.
                    output = " ""Coldest_Month"" , ""Annual_Heating_DB_99.0%"" , ""Annual_MCWS_to_99.6%_DB"", ""Annual_PCWD_to_99.6%_DB"" "

                Case ASHRAEEnums.DesignConditionType.AnnualCoolingDB0p4, ASHRAEEnums.DesignConditionType.AnnualCoolingDB1, ASHRAEEnums.DesignConditionType.AnnualCoolingDB2
                    ' Example: AnnualCoolingDB1 with hottest month 7 gives "Annual_Cooling_1%_DB"
                    ' and "Annual_Cooling_1%_MCWB", then the Jul 5% range columns and the Jul taub
                    ' and taud, then the annual 0.4% wind columns. That makes eight columns in
                    ' all.
                    output = String.Format(" ""Annual_Cooling_{0}%_DB"" , ""Annual_Cooling_{1}%_MCWB"" ,", cooling0p4, cooling0p4) &
                    String.Format(" ""Mean_Daily_Dry_Bulb_Temperature_Range_Coincident_with_5%_Design_Dry_Bulb_Temperature_{0}"" , ", shortType) &
                    String.Format(" ""Mean_Daily_Wet_Bulb_Temperature_Range_Coincident_with_5%_Design_Dry_Bulb_Temperature_{0}"" , ", shortType) &
                    String.Format(" ""Clear-Sky_Optical_Depth_for_Beam_Irradiance_(taub)_{0}"" , ", shortType) &
                    String.Format(" ""Clear-Sky_Optical_Depth_for_Diffuse_Irradiance_(taud)_{0}"" , ", shortType) &
                    " ""Annual_MCWS_to_0.4%_DB"" , ""Annual_PCWD_to_0.4%_DB"" "


                Case ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Jan,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Jan,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Feb,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Feb,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Mar,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Mar,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Apr,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Apr,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4May, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2May,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5May, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10May,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Jun,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Jun,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Jul,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Jul,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Aug,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Aug,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Sep,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Sep,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Oct,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Oct,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Nov,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Nov,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB0p4Dec, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB2Dec,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingDB5Dec, ASHRAEEnums.DesignConditionType.MonthlyCoolingDB10Dec


                    ' Example: MonthlyCoolingDB5Mar with month 3 gives
                    ' "5%_Monthly_Design_Dry_Bulb_Temperature_Mar" and its coincident wet-bulb
                    ' column, then the Mar range and tau columns. The range columns always use the
                    ' 5% names and the wind columns the annual 0.4% names, whatever the
                    ' percentage.
                    output = String.Format(" ""{0}%_Monthly_Design_Dry_Bulb_Temperature_{1}"" ,", cooling0p4, shortType) &
                    String.Format(" ""Mean_Wet_Bulb_Coincident_with_{0}%_Monthly_Design_Dry_Bulb_Temperature_{1}"" ,", cooling0p4, shortType) &
                    String.Format(" ""Mean_Daily_Dry_Bulb_Temperature_Range_Coincident_with_5%_Design_Dry_Bulb_Temperature_{0}"" , ", shortType) &
                    String.Format(" ""Mean_Daily_Wet_Bulb_Temperature_Range_Coincident_with_5%_Design_Dry_Bulb_Temperature_{0}"" , ", shortType) &
                    String.Format(" ""Clear-Sky_Optical_Depth_for_Beam_Irradiance_(taub)_{0}"" , ", shortType) &
                    String.Format(" ""Clear-Sky_Optical_Depth_for_Diffuse_Irradiance_(taud)_{0}"" , ", shortType) &
                    " ""Annual_MCWS_to_0.4%_DB"" , ""Annual_PCWD_to_0.4%_DB"" "

                Case ASHRAEEnums.DesignConditionType.AnnualCoolingWB0p4, ASHRAEEnums.DesignConditionType.AnnualCoolingWB1, ASHRAEEnums.DesignConditionType.AnnualCoolingWB2

                    ' The wet-bulb design value comes first and the coincident dry bulb second.
                    ' This is the order the wet-bulb read branch relies on when it parses cell 0
                    ' into WBT.
                    output = String.Format(" ""Annual_Evaporation_{0}%_WB"" , ""Annual_Evaporation_{1}%_MCDB"" ,", cooling0p4, cooling0p4) &
                    String.Format(" ""Mean_Daily_Dry_Bulb_Temperature_Range_Coincident_with_5%_Design_Wet_Bulb_Temperature_{0}"" , ", shortType) &
                    String.Format(" ""Mean_Daily_Wet_Bulb_Temperature_Range_Coincident_with_5%_Design_Wet_Bulb_Temperature_{0}"" , ", shortType) &
                    String.Format(" ""Clear-Sky_Optical_Depth_for_Beam_Irradiance_(taub)_{0}"" , ", shortType) &
                    String.Format(" ""Clear-Sky_Optical_Depth_for_Diffuse_Irradiance_(taud)_{0}"" , ", shortType) &
                    " ""Annual_MCWS_to_0.4%_DB"" , ""Annual_PCWD_to_0.4%_DB"" "


                Case ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Jan,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Jan, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Jan,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Feb,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Feb, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Feb,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Mar,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Mar, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Mar,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Apr,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Apr, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Apr,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4May, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2May,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5May, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10May,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Jun,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Jun, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Jun,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Jul,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Jul, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Jul,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Aug,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Aug, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Aug,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Sep,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Sep, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Sep,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Oct,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Oct, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Oct,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Nov,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Nov, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Nov,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB0p4Dec, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB2Dec,
                     ASHRAEEnums.DesignConditionType.MonthlyCoolingWB5Dec, ASHRAEEnums.DesignConditionType.MonthlyCoolingWB10Dec
                    'the dryBulb, wetBulb, dbtSpr, wbtSpr are interchanged because the design conditions are reported in order of enthalpy not dry bulb.
                    output = String.Format(" ""{0}%_Monthly_Design_Wet_Bulb_Temperature_{1}"" ,", cooling0p4, shortType) &
                    String.Format(" ""Mean_Dry_Bulb_Coincident_with_{0}%_Monthly_Design_Wet_Bulb_Temperature_{1}"" ,", cooling0p4, shortType) &
                    String.Format(" ""Mean_Daily_Dry_Bulb_Temperature_Range_Coincident_with_5%_Design_Wet_Bulb_Temperature_{0}"" , ", shortType) &
                    String.Format(" ""Mean_Daily_Wet_Bulb_Temperature_Range_Coincident_with_5%_Design_Wet_Bulb_Temperature_{0}"" , ", shortType) &
                    String.Format(" ""Clear-Sky_Optical_Depth_for_Beam_Irradiance_(taub)_{0}"" , ", shortType) &
                    String.Format(" ""Clear-Sky_Optical_Depth_for_Diffuse_Irradiance_(taud)_{0}"" , ", shortType) &
                    " ""Annual_MCWS_to_0.4%_DB"" , ""Annual_PCWD_to_0.4%_DB"" "

                ' Reached by any type not listed above, such as CustomCoolingDesignDay and
                ' CustomHeatingDesignDay. The exception is raised before any query runs.
                Case Else : Throw New NotImplementedException("No data is currently returned for this design condition type.")

            End Select

            ' Never empty here, because every type that reaches this line has been given a column
            ' list.
            Return output

        End Function

        ''' <summary>
        ''' Returns the three-letter month suffix used at the end of the monthly column names, for
        ''' example 7 gives "Jul".
        ''' </summary>
        Private Function GetSQLMonthString(ByVal month As Integer) As String

            Select Case month
                Case 1 : Return "Jan"
                Case 2 : Return "Feb"
                Case 3 : Return "Mar"
                Case 4 : Return "Apr"
                Case 5 : Return "May"
                Case 6 : Return "Jun"
                Case 7 : Return "Jul"
                Case 8 : Return "Aug"
                Case 9 : Return "Sep"
                Case 10 : Return "Oct"
                Case 11 : Return "Nov"
                Case 12 : Return "Dec"
                ' This is reached, for example, with month 0 when an annual cooling station has no
                ' Hottest_Month row.
                Case Else : Throw New ArgumentException("The given month must be an Integer between 1 and 12")
            End Select

        End Function

        ''' <summary>
        ''' Constructor for a new instance of an ASHRAEWeatherDatabaseWrapper.
        ''' </summary>
        ''' <param name="filepath"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal filepath As String)

            'an exception checking region to ensure a valid filepath is passed.
            If IO.File.Exists(filepath) = False Then
                ' The file's existence is checked before any connection is attempted.
                Throw New ArgumentException(String.Format("The provided filepath {0} does not correspond to a file.", filepath))
            End If


            Try
                ' Version=3 selects the SQLite 3 format. The connection then stays open until
                ' this instance is disposed.
                connection = New SQLiteConnection(String.Format("Data Source={0};Version=3;", filepath))
                ' Opened once here. Every later query reuses this connection instead of opening
                ' its own.
                connection.Open()
            Catch ex As Exception
                ' Any failure to build or open the connection is thrown back to the caller, and no
                ' wrapper is created.
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Closes the shared connection opened in the constructor.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Setting the field to Nothing makes a second Dispose call do nothing.
            If connection IsNot Nothing Then
                connection.Dispose()
                connection = Nothing
            End If
        End Sub


    End Class


End Namespace
