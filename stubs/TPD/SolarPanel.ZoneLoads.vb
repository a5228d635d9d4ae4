' Stand-in for the host's TPD type library: a solar thermal panel (plant component).
Partial Public Class SolarPanel
    ''' <summary>Links a zone load of the document's results to the panel (its marked surfaces are the panel's).</summary>
    Public Sub AddZoneLoad(load As ZoneLoad)
        Links.Add(load)
    End Sub
End Class
