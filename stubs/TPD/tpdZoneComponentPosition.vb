' Stand-in for the host's TPD type library: tpdZoneComponentPosition (members named as the callers name them).
Public Enum tpdZoneComponentPosition
    tpdZoneCompPosInside = 0
    tpdZoneCompPosOutside = 1
End Enum
