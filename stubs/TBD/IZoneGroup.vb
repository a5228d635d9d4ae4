' Stand-in for the host's TBD type library: a zone group's interface, under the name 004 casts to.
Public Interface IZoneGroup
    ReadOnly Property name As String
    ReadOnly Property type As Integer
    Function GetZone(index As Integer) As zone
End Interface
