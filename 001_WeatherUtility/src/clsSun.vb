''' <summary>
''' Sun position for one hour of the weather year and the solar irradiance that hour brings onto
''' vertical surfaces facing north, east, south and west, split from the horizontal global and
''' diffuse radiation (isotropic sky, ground reflecting GSR of the global radiation).
''' </summary>
Public Class clsSun
    Private Const DegToRad As Double = Math.PI / 180.0
    ''' <summary>The beam normal irradiance cannot exceed what reaches the top of the atmosphere (W/m2).</summary>
    Private Const SolarConstant As Double = 1367.0

    Private ReadOnly latitude As Double       ' deg N
    Private ReadOnly longitude As Double      ' deg E
    Private ReadOnly timeZone As Double       ' hours ahead of UTC
    Private ReadOnly groundReflectance As Double

    Private azimuth As Double     ' deg, clockwise from north
    Private elevation As Double   ' deg above the horizon
    Private diffuseHorizontal As Double
    Private globalHorizontal As Double

    Public Sub New(lat As Single, lon As Single, tz As Single, GSR As Single)
        latitude = lat
        longitude = lon
        timeZone = tz
        groundReflectance = GSR
    End Sub

    ''' <summary>
    ''' Sun position at the middle of hour of the year hourOfYear (1 to 8760, hour 1 being 00:00 to
    ''' 01:00 local standard time on 1 January).
    ''' </summary>
    Public Sub CalculateAzimuthElevation(hourOfYear As Integer)
        Dim day As Integer = (hourOfYear - 1) \ 24 + 1
        Dim clockTime As Double = ((hourOfYear - 1) Mod 24) + 0.5

        ' Equation of time in minutes and declination in degrees for the day of the year.
        Dim b As Double = 2.0 * Math.PI * (day - 81) / 364.0
        Dim equationOfTime As Double = 9.87 * Math.Sin(2.0 * b) - 7.53 * Math.Cos(b) - 1.5 * Math.Sin(b)
        Dim declination As Double = 23.45 * Math.Sin(2.0 * Math.PI * (284 + day) / 365.0) * DegToRad

        Dim solarTime As Double = clockTime + (longitude - 15.0 * timeZone) / 15.0 + equationOfTime / 60.0
        Dim hourAngle As Double = 15.0 * (solarTime - 12.0) * DegToRad
        Dim lat As Double = latitude * DegToRad

        Dim sinElevation As Double = Math.Sin(lat) * Math.Sin(declination) + Math.Cos(lat) * Math.Cos(declination) * Math.Cos(hourAngle)
        elevation = Math.Asin(Math.Max(-1.0, Math.Min(1.0, sinElevation))) / DegToRad

        Dim az As Double = Math.Atan2(-Math.Cos(declination) * Math.Sin(hourAngle),
                                      Math.Sin(declination) * Math.Cos(lat) - Math.Cos(declination) * Math.Sin(lat) * Math.Cos(hourAngle)) / DegToRad
        If az < 0 Then az += 360.0
        azimuth = az
    End Sub

    ''' <summary>Diffuse and global radiation on the horizontal for the hour last positioned (W/m2).</summary>
    Public Sub SetThisHourHorizontalGlobal(diffuse As Single, globalRadiation As Single)
        diffuseHorizontal = diffuse
        globalHorizontal = globalRadiation
    End Sub

    Public Function GetVerticalSolarNorth() As Single
        Return VerticalSolar(0.0)
    End Function

    Public Function GetVerticalSolarEast() As Single
        Return VerticalSolar(90.0)
    End Function

    Public Function GetVerticalSolarSouth() As Single
        Return VerticalSolar(180.0)
    End Function

    Public Function GetVerticalSolarWest() As Single
        Return VerticalSolar(270.0)
    End Function

    ''' <summary>Beam, sky diffuse and ground-reflected radiation on a vertical surface facing surfaceAzimuth.</summary>
    Private Function VerticalSolar(surfaceAzimuth As Double) As Single
        Dim beam As Double = 0
        If elevation > 0 Then
            Dim beamNormal As Double = Math.Min(Math.Max(0.0, globalHorizontal - diffuseHorizontal) / Math.Sin(elevation * DegToRad), SolarConstant)
            Dim cosIncidence As Double = Math.Cos(elevation * DegToRad) * Math.Cos((azimuth - surfaceAzimuth) * DegToRad)
            beam = beamNormal * Math.Max(0.0, cosIncidence)
        End If
        ' A vertical surface sees half the sky and half the ground.
        Dim skyDiffuse As Double = diffuseHorizontal * 0.5
        Dim groundReflected As Double = globalHorizontal * groundReflectance * 0.5
        Return CSng(beam + skyDiffuse + groundReflected)
    End Function
End Class
