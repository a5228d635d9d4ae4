' Stand-in for the host's TPD type library: a zone of a system (its zone loads and zone components).
Public Class SystemZone
    Inherits TPDComponentBase
    Implements SystemComponent

    Public Property FreshAir As New SizedVariable
    Public Property FlowRate As SizedVariable = New SizedFlowVariable

    Public Function GetZoneComponentCount() As Integer
        Return Children.OfType(Of ZoneComponent)().Count()
    End Function

    Public Function GetZoneComponent(index As Integer) As ZoneComponent
        Return Children.OfType(Of ZoneComponent)().ElementAtOrDefault(index - 1)
    End Function

    Public Function GetZoneLoadCount() As Integer
        Return Children.OfType(Of ZoneLoad)().Count()
    End Function

    Public Function GetZoneLoad(index As Integer) As ZoneLoad
        Return Children.OfType(Of ZoneLoad)().ElementAtOrDefault(index - 1)
    End Function

    ' ---- stand-in's own API ----
    Public Function AddZoneComponent(Of T As {TPDComponentBase, ZoneComponent})(component As T) As T
        Return AddChild(component)
    End Function

    Public Function AddZoneLoad(name As String, zoneGuid As String) As ZoneLoad
        Return AddChild(New ZoneLoad With {.Name = name, .GUID = zoneGuid})
    End Function
End Class
