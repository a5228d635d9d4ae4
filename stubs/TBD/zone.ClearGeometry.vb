' Stand-in for the host's TBD type library: the rest of zone as the 3D model's export into an existing TBD uses it.
Partial Public Class zone
    ''' <summary>Drops the zone's surfaces and rooms, so that a new export from the 3D model writes them anew.</summary>
    Public Sub ClearGeometry()
        surfacesField.Clear()
        roomsField.Clear()
    End Sub
End Class
