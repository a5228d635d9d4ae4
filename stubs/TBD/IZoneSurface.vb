' Stand-in for the host's TBD type library: a zone surface's interface, under the name 004 casts to.
Public Interface IZoneSurface
    ReadOnly Property zone As zone
    ReadOnly Property number As Integer
    ReadOnly Property area As Single
    ReadOnly Property buildingElement As buildingElement
End Interface
