Imports System.Data.SQLite
Imports Microsoft.Win32

''' <summary>Weather inputs made by the tests: an ASHRAE design-conditions database from the shipped schema and a
''' GALDAVIA weather file made with the stand-in's API.</summary>
Public Module TestData

    ''' <summary>A database from Data/ASHRAE/weatherdata2017.sql holding the given stations (WMO, name, lat, lon,
    ''' 99.6% heating dry bulb); every design value column gets a plain number. Its path is written to the
    ''' registry value the ASHRAE page reads, as the installer would.</summary>
    Public Function MakeAshraeDb(dir As String, ParamArray stations As Object()()) As String
        Dim file = Path.Combine(dir, "weatherdata2017.db")
        Using con As New SQLiteConnection("Data Source=" & file & ";Version=3;")
            con.Open()
            Dim cmd = con.CreateCommand()
            cmd.CommandText = IO.File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "ASHRAE", "weatherdata2017.sql"))
            cmd.ExecuteNonQuery()
            Dim columns As New List(Of String)
            cmd.CommandText = "PRAGMA table_info(weatherdata2017)"
            Using r = cmd.ExecuteReader()
                While r.Read() : columns.Add(r.GetString(1)) : End While
            End Using
            For Each st In stations
                Dim insert = con.CreateCommand()
                insert.CommandText = "INSERT INTO weatherdata2017 VALUES (" & String.Join(",", columns.Select(Function(c, i) "@p" & i)) & ")"
                For i = 0 To columns.Count - 1
                    insert.Parameters.AddWithValue("@p" & i, ColumnValue(columns(i), st))
                Next
                insert.ExecuteNonQuery()
            Next
        End Using
        Registry.CurrentUser.CreateSubKey("Software\EDSL\TBD\Paths").SetValue("ASHRAEFundermentalsDatabase", file)
        Return file
    End Function

    Private Function ColumnValue(column As String, st As Object()) As Object
        Select Case column
            Case "WMO" : Return st(0)
            Case "Station_Name" : Return st(1)
            Case "Lat" : Return st(2)
            Case "Lon" : Return st(3)
            Case "Elev" : Return 20.0
            Case "StdP" : Return 101.1
            Case "TZ_Offset" : Return 0.0
            Case "Period" : Return "8201"
            Case "Hottest_Month" : Return "7"
            Case "Coldest_Month" : Return "1"
            Case "Annual_Heating_DB_99.6%" : Return CStr(st(4))
            Case "Annual_Heating_DB_99.0%" : Return CStr(CDbl(st(4)) + 2)
        End Select
        If column.Contains("MCWS") Then Return "4"
        If column.Contains("PCWD") Then Return "270"
        If column.Contains("taub") Then Return "0.45"
        If column.Contains("taud") Then Return "2.1"
        ' daily ranges: dry bulb 8 / wet bulb 3 with the design dry bulb, 7 / 2 with the design wet bulb
        If column.Contains("Range") Then Return CStr(If(column.StartsWith("Mean_Daily_Dry"), 8, 3) - If(column.Contains("Design_Wet_Bulb"), 1, 0))
        ' design dry bulb 30 with coincident wet bulb 20; design wet bulb 22 with coincident dry bulb 27
        If column.StartsWith("Mean_Wet_Bulb") OrElse column.EndsWith("MCWB") Then Return "20"
        If column.StartsWith("Mean_Dry_Bulb") OrElse column.EndsWith("MCDB") Then Return "27"
        If column.Contains("Wet_Bulb") OrElse column.EndsWith("_WB") Then Return "22"
        Return "30"
    End Function

    ''' <summary>A GALDAVIA file with one weather year at the given place, its dry bulb and radiation peaking on
    ''' peakDay; the registry names it as the host's weather file.</summary>
    Public Function MakeGaldavia(dir As String, lat As Single, lon As Single, peakDay As Integer) As String
        Dim file = Path.Combine(dir, "weather.galdavia")
        Dim doc As New GALDAVIA.Document : doc.create(file)
        Dim wy = doc.weatherRoot.AddChildFolder().AddWeatherYear()
        wy.name = "Test year" : wy.latitude = lat : wy.longitude = lon
        For d = 1 To 365
            Dim wd = wy.weatherDays(d)
            For h = 1 To 24
                wd.dryBulb(h) = CSng(8 + 20 * Math.Exp(-((d - peakDay) / 20.0) ^ 2) + 4 * Math.Sin(Math.PI * (h - 6) / 12))
                wd.globalRadiation(h) = CSng(Math.Max(0, 500 * Math.Sin(Math.PI * (h - 6) / 12)))
                wd.humidity(h) = 55
            Next
        Next
        doc.save() : doc.close()
        Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TBD\Paths").SetValue("WeatherFile", file)
        Return file
    End Function
End Module
