' Stand-in for the host's TPD type library: tpdChilledBeamFlag (members named as the callers name them).
Public Enum tpdChilledBeamFlag
    tpdChilledBeamHeatingEnabled = 1
End Enum
