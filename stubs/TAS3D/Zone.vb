' Stand-in for the host's TAS3D 3D model library: a zone of the building with the surfaces that bound it.
Public Class Zone
    Friend building As Building
    Friend ReadOnly Faces As New List(Of Face)

    Public Property name As String = ""
    Public Property description As String = ""
    Public Property colour As UInteger

    ''' <summary>The zone set the zone was added to.</summary>
    Public Property zoneSet As zoneSet

    ''' <summary>Removes the zone from the building and from its zone set.</summary>
    Public Sub Delete()
        building.Zones.Remove(Me)
        If zoneSet IsNot Nothing Then zoneSet.Zones.Remove(Me)
    End Sub
End Class
