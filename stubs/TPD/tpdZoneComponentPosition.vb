' Stand-in for the host's TPD type library: tpdZoneComponentPosition (members named as the callers name them).
Public Enum tpdZoneComponentPosition
    tpdZoneCompPosInside = 0
    tpdZoneCompPosOutside = 1
    tpdZoneComponentPositionLoad = 2
    tpdZoneComponentTerminal = 3
    tpdZoneComponentNone = 4
    ZCP_MIN_FACADE = 5
    ZCP_MAX_FACADE = 6
    tpdZoneCompPosRoom = 7
    tpdZoneCompTerminal = 8
    tpdZoneComponentPosition_active = 9
    tpdZoneComponentPosition_passive = 10
End Enum
