' Stand-in for the host's TBD type library: the rest of RoomSurface as 025 uses it.
Partial Public Class RoomSurface
    ''' <summary>The room of the zone that holds this room surface; Nothing when none does.</summary>
    Public Function GetRoom() As room
        If zoneSurface Is Nothing OrElse zoneSurface.zone Is Nothing Then Return Nothing
        Dim r As Integer = 0
        While zoneSurface.zone.GetRoom(r) IsNot Nothing
            Dim rm As room = zoneSurface.zone.GetRoom(r)
            Dim k As Integer = 0
            While rm.GetSurface(k) IsNot Nothing
                If rm.GetSurface(k) Is Me Then Return rm
                k += 1
            End While
            r += 1
        End While
        Return Nothing
    End Function
End Class
