' Stand-in for the host's TAS3D 3D model library: the building of a 3D model: elements, window types, zones and zone sets, numbered from 1.
Public Class Building
    Implements IBuilding

    Friend ReadOnly Elements As New List(Of Element)
    Friend ReadOnly Windows As New List(Of window)
    Friend ReadOnly Zones As New List(Of Zone)
    Friend ReadOnly ZoneSets As New List(Of zoneSet)

    Public Property GUID As String = System.Guid.NewGuid().ToString("B").ToUpperInvariant()
    Public Property name As String = ""

    Public Function AddElement(name As String, colour As UInteger, width As Double) As Element
        Dim e As New Element With {.name = name, .colour = colour, .width = width}
        Elements.Add(e)
        Return e
    End Function

    Public Function GetElement(index As Integer) As Element Implements IBuilding.GetElement
        Return Item(Elements, index)
    End Function

    Public Function AddWindow(name As String, openingType As Integer, colour As UInteger, height As Double, width As Double, level As Double) As window
        Dim w As New window With {.name = name, .openingType = openingType, .colour = colour, .height = height, .width = width, .level = level}
        Windows.Add(w)
        Return w
    End Function

    Public Function GetWindow(index As Integer) As window
        Return Item(Windows, index)
    End Function

    Public Function AddZoneSet(name As String, description As String, numOfZones As Integer) As zoneSet
        Dim zs As New zoneSet With {.building = Me, .name = name, .description = description}
        ZoneSets.Add(zs)
        For i = 1 To numOfZones
            zs.AddZone()
        Next
        Return zs
    End Function

    Public Function GetZone(index As Integer) As Zone
        Return Item(Zones, index)
    End Function

    Public Function GetZoneSet(index As Integer) As zoneSet
        Return Item(ZoneSets, index)
    End Function

    Private Shared Function Item(Of T As Class)(list As List(Of T), index As Integer) As T
        If index < 1 OrElse index > list.Count Then Return Nothing
        Return list(index - 1)
    End Function
End Class
