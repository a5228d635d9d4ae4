' Stand-in for the host's TPD type library: tpdSensorPosition (members are the names the callers use).
Public Enum tpdSensorPosition
    tpdSensorPositionInlet
End Enum
