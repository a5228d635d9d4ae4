' Stand-in for the host's TasConv type library: the unit codes the callers convert, their SI -> IP factors and names (internal table).
Friend Module UnitTable
    ' code: (SI name, IP name, factor SI -> IP); temperature is handled apart
    Private ReadOnly table As New Dictionary(Of Integer, Tuple(Of String, String, Double)) From {
        {11, Tuple.Create("mm", "in", 0.0393700787)},
        {12, Tuple.Create("m", "ft", 3.2808399)},
        {13, Tuple.Create("km", "mi", 0.621371192)},
        {22, Tuple.Create("K", "°F", 1.8)},
        {31, Tuple.Create("m/s", "mph", 2.23693629)},
        {32, Tuple.Create("m/s", "mph", 2.23693629)},
        {41, Tuple.Create("m", "ft", 3.2808399)},
        {51, Tuple.Create("W", "Btu/h", 3.41214163)},
        {53, Tuple.Create("W", "Btu/h", 3.41214163)},
        {71, Tuple.Create("W/m²", "W/ft²", 0.09290304)},
        {72, Tuple.Create("W/m²", "Btu/h·ft²", 0.316998331)},
        {81, Tuple.Create("m²", "ft²", 10.7639104)},
        {82, Tuple.Create("m³", "ft³", 35.3146667)},
        {83, Tuple.Create("l", "gal", 0.264172052)},
        {91, Tuple.Create("kg/m³", "lb/ft³", 0.0624279606)},
        {101, Tuple.Create("W", "Btu/h", 3.41214163)},
        {102, Tuple.Create("l", "gal", 0.264172052)},
        {103, Tuple.Create("l/s", "cfm", 2.11888)},
        {104, Tuple.Create("l/s/m²", "cfm/ft²", 0.196850394)},
        {111, Tuple.Create("lux", "fc", 0.09290304)},
        {112, Tuple.Create("lm/W", "lm/W", 1.0)},
        {113, Tuple.Create("W/m²/100lux", "W/ft²/100fc", 1.0)},
        {121, Tuple.Create("g/h", "lb/h", 0.00220462262)},
        {122, Tuple.Create("l/h", "ft³/h", 0.0353146667)},
        {131, Tuple.Create("W/m²K", "Btu/h·ft²·°F", 0.176110176)},
        {132, Tuple.Create("W/m·K", "Btu/h·ft·°F", 0.577789317)},
        {133, Tuple.Create("J/kg·K", "Btu/lb·°F", 0.000238845897)},
        {135, Tuple.Create("W/m²K²", "Btu/h·ft²·°F²", 0.0978389867)},
        {151, Tuple.Create("W/(l/s)", "W/cfm", 0.471947443)},
        {153, Tuple.Create("l/s", "cfm", 2.11888)},
        {161, Tuple.Create("kJ/kg", "Btu/lb", 0.429922614)},
        {202, Tuple.Create("%", "%", 1.0)},
        {212, Tuple.Create("ach", "ach", 1.0)}}

    ' the code the callers pass for a temperature
    Private Function IsTemperature(unitType As Integer) As Boolean
        Return unitType = UnitTypes.Temparature
    End Function

    Function ToIP(value As Double, unitType As Integer) As Double
        If IsTemperature(unitType) Then Return value * 9 / 5 + 32
        Return value * Factor(unitType)
    End Function

    Function FromIP(value As Double, unitType As Integer) As Double
        If IsTemperature(unitType) Then Return (value - 32) * 5 / 9
        Return value / Factor(unitType)
    End Function

    Function Name(unitType As Integer, system As Integer) As String
        If IsTemperature(unitType) Then Return If(system = 1, "°F", "°C")
        If Not table.ContainsKey(unitType) Then Return ""
        Return If(system = 1, table(unitType).Item2, table(unitType).Item1)
    End Function

    Private Function Factor(unitType As Integer) As Double
        If Not table.ContainsKey(unitType) Then Return 1
        Return table(unitType).Item3
    End Function
End Module
