' Stand-in for the host's TPD type library: tpdCoolingControlMethod (members named as the callers name them).
Public Enum tpdCoolingControlMethod
    tpdCoolingControlMethodOnOff = 0
End Enum
