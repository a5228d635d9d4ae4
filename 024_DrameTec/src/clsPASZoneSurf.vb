Imports TBD

Public Class clsPASZoneSurf
    ' Class to collect zone surface data from the TBD.exe
    ' Data to capture includes...
    '    Altitude
    '    AltitudeRange
    '    Inclination
    '    zone (surface)

    Public Property Altitude As Double
    Public Property AltitudeRange As Double
    Public Property Inclination As Double
    Public Property Zone As TBD.zone

    ''' <summary>
    ''' The three Double values are copied once and do not follow later changes to the TBD surface.
    ''' </summary>
    Public Sub CopyTBDZoneSurface(myTBDZS As TBD.zoneSurface)

        Altitude = myTBDZS.altitude
        AltitudeRange = myTBDZS.altitudeRange
        Inclination = myTBDZS.inclination
        Zone = myTBDZS.zone

    End Sub
End Class
