' Stand-in for the host's TAS3D 3D model library: the importer that takes surfaces and openings by their corner points and builds them into the zones.
Public Class WrImportIDF
    Private ReadOnly building As Building
    Private ReadOnly queued As New List(Of KeyValuePair(Of Zone, Face))

    Friend Sub New(building As Building)
        Me.building = building
    End Sub

    ''' <summary>A surface of zone from coords (rows x, y, z; one column per corner). adiabatic: bounded by the zone itself.</summary>
    Public Sub AddSurface(zone As Zone, element As Element, reversed As Boolean, adiabatic As Boolean, coords As Double(,))
        queued.Add(New KeyValuePair(Of Zone, Face)(zone, New Face With {.Element = element, .Reversed = reversed, .Adiabatic = adiabatic, .Points = Face.PointsOf(coords)}))
    End Sub

    ''' <summary>A surface between zone and otherZone.</summary>
    Public Sub AddInternalSurface(zone As Zone, otherZone As Zone, element As Element, reversed As Boolean, coords As Double(,))
        queued.Add(New KeyValuePair(Of Zone, Face)(zone, New Face With {.Element = element, .OtherZone = otherZone, .Reversed = reversed, .Points = Face.PointsOf(coords)}))
    End Sub

    ''' <summary>An opening of window type w in the surface added last: it faces as that surface, its corners wound as the surface's whichever way they come.</summary>
    Public Sub AddOpening(w As window, coords As Double(,))
        Dim f = queued(queued.Count - 1).Value, pts = Face.PointsOf(coords)
        Dim a = Newell(f.Points), b = Newell(pts)
        If a(0) * b(0) + a(1) * b(1) + a(2) * b(2) < 0 Then pts.Reverse()
        f.Openings.Add(New KeyValuePair(Of window, List(Of Double()))(w, pts))
    End Sub

    ''' <summary>Puts every queued surface into its zone.</summary>
    Public Sub CreateImportedModel()
        For Each q In queued
            q.Key.Faces.Add(q.Value)
        Next
        queued.Clear()
    End Sub
End Class
